' Handles the product grid of a purchase-order form. In the grid, columns carry a store-code
' suffix when bMultiloja is set and plain names otherwise. VerificaMinimo reads the current row
' into a minimum-stock dialog and writes confirmed changes to the database. It then logs them,
' recalculates the purchase suggestion and rebuilds the grid. VerificaProdLoja fills _dtProduto
' with the other stores' rows for each product and re-sorts it by description. Form and grid key
' handlers map function keys to buttons, confirm Alt+S clearing, and turn single-store keystrokes
' into formatted numbers in columns 7 and 8.
Option Explicit On

Imports System.ComponentModel
Imports ZenreRa
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares

Partial Public Class FormCpa002

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only when the current column's upper-cased name contains MINIMO or COMPRA. A confirmed
    ''' dialog with a changed minimum or informed demand runs the update and logs it. The new values
    ''' then go back into the grid, and the row's purchase cell is reformatted and reselected.
    ''' </summary>
    Private Sub VerificaMinimo()
        Dim bTem As Boolean

        Dim iLinha As Integer
        Dim iCol As Integer
        Dim iColDias As Integer
        Dim iColMin As Integer
        Dim iColDemInf As Integer
        Dim iColDemInfDia As Integer
        Dim iColQtdMinAnt As Integer
        Dim iCas As Integer
        Dim sLoja As String = String.Empty

        ' Created before the Try so the Finally block can dispose it on every exit path, including
        ' the early ones where nothing is shown.
        Dim oFrmMin As New Almevik.FormMin001

        Try

            If ProdutosDataGridView.RowCount > 0 Then  ' Se o grid nao estiver vazio

                ' This is a substring test, so any column whose name contains MINIMO counts, not
                ' only one named exactly MINIMO.
                bTem = ProdutosDataGridView.Columns.Item(ProdutosDataGridView.CurrentCell.ColumnIndex).Name.ToUpper.IndexOf("MINIMO") >= 0

                If Not bTem Then
                    bTem = ProdutosDataGridView.Columns.Item(ProdutosDataGridView.CurrentCell.ColumnIndex).Name.ToUpper.IndexOf("COMPRA") >= 0
                End If

                If bTem Then
                    ' iCas starts at zero and is passed to CalcularSugestaoCompra; afterwards it
                    ' is the decimal count given to FormatDec for the three cells written back.
                    iCas = 0

                    iLinha = ProdutosDataGridView.CurrentRow.Index

                    If bMultiloja Then
                        If ProdutosDataGridView.Columns.Item(ProdutosDataGridView.CurrentCell.ColumnIndex).Name.ToUpper.IndexOf("MINIMO") >= 0 Then
                            ' The store code is what remains after removing the keyword, e.g.
                            ' column "MINIMO03" gives sLoja "03", so the cells read below are
                            ' "PENDENTE03", "ESTOQUE03" and so on.
                            sLoja = Trim(ProdutosDataGridView.Columns.Item(ProdutosDataGridView.CurrentCell.ColumnIndex).Name.ToUpper.Replace("MINIMO", ""))
                        Else
                            sLoja = Trim(ProdutosDataGridView.Columns.Item(ProdutosDataGridView.CurrentCell.ColumnIndex).Name.ToUpper.Replace("COMPRA", ""))
                        End If

                        With oFrmMin._strSugestao
                            .sCodLoja = sLoja
                            ' A cell value that CDec cannot convert raises an exception that the
                            ' outer Catch shows as a message; the dialog is then never opened and
                            ' nothing is saved.
                            .dPendente = CDec(ProdutosDataGridView.Rows(iLinha).Cells("PENDENTE" & sLoja).Value)
                            .dEstoque = CDec(ProdutosDataGridView.Rows(iLinha).Cells("ESTOQUE" & sLoja).Value)                                                                     'grid
                            .dEmbalagem = CDec(ProdutosDataGridView.Rows(iLinha).Cells("EMBALAGEM" & sLoja).Value)
                            .dDemInf = CDec(ProdutosDataGridView.Rows(iLinha).Cells("Informada" & sLoja).Value)                                           'grid
                            .dDemCalc = CDec(ProdutosDataGridView.Rows(iLinha).Cells("Calculada" & sLoja).Value)
                            .dCompra = CDec(ProdutosDataGridView.Rows(iLinha).Cells("VCompra" & sLoja).Value)                                                               'grid
                            .dEstMinAnt = CDec(ProdutosDataGridView.Rows(iLinha).Cells("MINIMO" & sLoja).Value)
                            .dDemInfAnt = CDec(ProdutosDataGridView.Rows(iLinha).Cells("Informada" & sLoja & "dia").Value)
                            .dQtdFalta = CDec(ProdutosDataGridView.Rows(iLinha).Cells("faltas" & sLoja).Value)
                            .dQtdVenda = CDec(ProdutosDataGridView.Rows(iLinha).Cells("venda" & sLoja).Value)
                            .dQtdOrcamento = CDec(ProdutosDataGridView.Rows(iLinha).Cells("orcamento" & sLoja).Value)
                        End With

                    Else
                        With oFrmMin._strSugestao
                            ' In single-store mode the store code is the shared
                            ' ProPublicas.sCodLoja rather than a column suffix.
                            .sCodLoja = ProPublicas.sCodLoja
                            .dPendente = CDec(ProdutosDataGridView.Rows(iLinha).Cells("PENDENTE").Value)
                            .dEstoque = CDec(ProdutosDataGridView.Rows(iLinha).Cells("ESTOQUE").Value)                                                                     'grid
                            ' dEstMinAnt is assigned twice in this block; the qtaestoqueminimo
                            ' value below is the one the dialog receives.
                            .dEstMinAnt = CDec(ProdutosDataGridView.Rows(iLinha).Cells("ESTOQUEMINIMO").Value)
                            .dEmbalagem = CDec(ProdutosDataGridView.Rows(iLinha).Cells("EMBALAGEM").Value)
                            .dDemInf = CDec(ProdutosDataGridView.Rows(iLinha).Cells("DemandaInformadadia").Value)                                           'grid
                            .dDemCalc = CDec(ProdutosDataGridView.Rows(iLinha).Cells("DemandaCalculada").Value)
                            .dCompra = CDec(ProdutosDataGridView.Rows(iLinha).Cells("ValorCompra").Value)                                                               'grid
                            .dEstMinAnt = CDec(ProdutosDataGridView.Rows(iLinha).Cells("qtaestoqueminimo").Value)
                            .dDemInfAnt = CDec(ProdutosDataGridView.Rows(iLinha).Cells("DemandaInformadadia").Value)
                            .dQtdFalta = CDec(ProdutosDataGridView.Rows(iLinha).Cells("faltas").Value)
                            .dQtdVenda = CDec(ProdutosDataGridView.Rows(iLinha).Cells("venda").Value)
                            .dQtdOrcamento = CDec(ProdutosDataGridView.Rows(iLinha).Cells("orcamento").Value)
                        End With

                    End If

                    ' Product, unit and days come from unsuffixed columns in both modes.
                    oFrmMin._strSugestao.sCodProd = CStr(ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value)
                    oFrmMin._strSugestao.sCodUnidade = CStr(ProdutosDataGridView.Rows(iLinha).Cells("COD_UNIDADE").Value)
                    oFrmMin._strSugestao.iDias = CInt(ProdutosDataGridView.Rows(iLinha).Cells("Dias").Value)
                    ' Modal, so everything after this line sees the values the user left in
                    ' _strSugestao.
                    oFrmMin.ShowDialog()

                    ' When _bSair is set, neither the database nor the grid is touched.
                    If Not oFrmMin._bSair Then
                        ' Compares the dialog's new values with the previous ones held in the same
                        ' structure; if both are unchanged, no update is sent.
                        If oFrmMin._strSugestao.dEstMin <> oFrmMin._strSugestao.dEstMinAnt OrElse oFrmMin._strSugestao.dDemInf <> oFrmMin._strSugestao.dDemInfAnt Then

                            ' The update carries the new minimum, new informed demand, store and
                            ' product.
                            _oComando.CommandText = CommandAutomatico.UpdateMinimo(oFrmMin._strSugestao.dEstMin, oFrmMin._strSugestao.dDemInf, oFrmMin._strSugestao.sCodLoja, oFrmMin._strSugestao.sCodProd)

                            ' The log entry, grid write-back and recalculation happen only if the
                            ' execution reports success.
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then

                                ' Records old and new minimum and informed demand with the current
                                ' date, store, product and user.
                                Conexao.Util.Registra_Ocor("Alterações efetuadas: Estoque Minimo de " & oFrmMin._strSugestao.dEstMinAnt & " Para " & oFrmMin._strSugestao.dEstMin & " Demanda Informada de " & oFrmMin._strSugestao.dDemInfAnt & " Para " & oFrmMin._strSugestao.dDemInf & " No Modulo de Pedido Automatico.", Publicas.objDATA.DToST(Conexao.Util.PegaData(), False), oFrmMin._strSugestao.sCodLoja, "P", oFrmMin._strSugestao.sCodProd, sUser, Nothing)

                                If bMultiloja Then

                                    ' Column indexes are resolved by name with the store suffix so
                                    ' the writes below hit the edited store's columns.
                                    iCol = ProdutosDataGridView.Columns("Compra" & oFrmMin._strSugestao.sCodLoja).Index
                                    iColMin = ProdutosDataGridView.Columns("Minimo" & oFrmMin._strSugestao.sCodLoja).Index
                                    iColDemInf = ProdutosDataGridView.Columns("Informada" & oFrmMin._strSugestao.sCodLoja).Index
                                    iColDemInfDia = ProdutosDataGridView.Columns("Informada" & oFrmMin._strSugestao.sCodLoja & "dia").Index
                                    iColQtdMinAnt = ProdutosDataGridView.Columns("QTAESTOQUEMINIMO" & oFrmMin._strSugestao.sCodLoja).Index

                                Else

                                    iCol = ProdutosDataGridView.Columns("Compra").Index
                                    iColMin = ProdutosDataGridView.Columns("EstoqueMinimo").Index
                                    iColDemInf = ProdutosDataGridView.Columns("DemandaInformada").Index
                                    iColDemInfDia = ProdutosDataGridView.Columns("DemandaInformadadia").Index
                                    iColQtdMinAnt = ProdutosDataGridView.Columns("QTAESTOQUEMINIMO").Index

                                End If

                                iColDias = ProdutosDataGridView.Columns("dias").Index

                                'Volta o valor de Estoque Minimo Anterior antes de calcular
                                ProdutosDataGridView.Rows(iLinha).Cells(iColQtdMinAnt).Value = oFrmMin._strSugestao.dEstMin

                                ' Together with the previous-minimum cell set just above, the grid
                                ' holds the new values before the suggestion is recalculated.
                                ProdutosDataGridView.Rows(iLinha).Cells(iColDemInfDia).Value = oFrmMin._strSugestao.dDemInf
                                'Verifica Sugestao
                                CalcularSugestaoCompra(oFrmMin._strSugestao, iCas, _bFalta, False, _sSugestao)

                                ' dSugestao is read after CalcularSugestaoCompra has run on the
                                ' same structure; all three values are formatted with iCas
                                ' decimals.
                                ProdutosDataGridView.Rows(iLinha).Cells(iColMin).Value = Publicas.objAUX.FormatDec(CStr(oFrmMin._strSugestao.dEstMin), iCas, True)
                                ProdutosDataGridView.Rows(iLinha).Cells(iColDemInf).Value = Publicas.objAUX.FormatDec(CStr(oFrmMin._strSugestao.dDemInf), iCas, True)
                                ProdutosDataGridView.Rows(iLinha).Cells(iCol).Value = Publicas.objAUX.FormatDec(CStr(oFrmMin._strSugestao.dSugestao), iCas, True)

                                ' Calls the CellLeave handler directly for the purchase cell so
                                ' the same processing as leaving that cell by hand runs on the new
                                ' value.
                                ProdutosDataGridView_CellLeave(ProdutosDataGridView, New DataGridViewCellEventArgs(iCol, iLinha))

                                ' Focus moves to the purchase column of the edited row, not back
                                ' to the minimum column the user started from.
                                ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iLinha).Cells(iCol)
                                ProdutosDataGridView.Rows(iLinha).Cells(iCol).Selected = True
                                ProdutosDataGridView.Refresh()

                                ' The grid is rebuilt for the current mode after the edit.
                                If bMultiloja Then
                                    Grid_Multiloja()
                                Else
                                    Grid_Loja(False, False)
                                End If

                            End If
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            ' Errors are shown and not rethrown, so callers never see a failure from this method.
            MessageBox.Show(Me, ex.Message, "Erro VerificaMinimo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposes the dialog whether or not it was shown or an error occurred.
            oFrmMin.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Linear search on CODIGO that stops at the first match. The match's purchase cell becomes
    ''' current, using the first entry of _arrCodLoja in multi-store mode. The method returns True
    ''' on a match and False when no row matches or the grid is empty.
    ''' </summary>
    Private Function VerificaPosicao(ByVal sCodProd As String) As Boolean

        Try
            VerificaPosicao = False
            For iX As Integer = 0 To ProdutosDataGridView.RowCount - 1
                If ProdutosDataGridView.Rows(iX).Cells("CODIGO").Value = sCodProd Then

                    If bMultiloja Then
                        ProdutosDataGridView.CurrentCell = CType(ProdutosDataGridView.Rows(iX).Cells("Compra" & _arrCodLoja(0)), DataGridViewCell)
                        ProdutosDataGridView.Rows(iX).Cells("Compra" & _arrCodLoja(0)).Selected = True
                    Else
                        ProdutosDataGridView.CurrentCell = CType(ProdutosDataGridView.Rows(iX).Cells("compra"), DataGridViewCell)
                        ProdutosDataGridView.Rows(iX).Cells("compra").Selected = True
                    End If

                    Try
                        ' Scrolling is skipped for the first row. A scrolling failure is swallowed
                        ' so the row still counts as found.
                        If ProdutosDataGridView.RowCount > 1 AndAlso iX > 0 Then
                            ProdutosDataGridView.FirstDisplayedScrollingRowIndex = iX
                            ProdutosDataGridView.Refresh()
                        End If
                    Catch ex As Exception

                    End Try

                    VerificaPosicao = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Wraps any error with the method name and rethrows, so the caller decides how to
            ' report it.
            Throw New Exception("Erro VerificaPosicao" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' For each product in _dtProduto, every store in _arrCodLoja without a row for that product is
    ''' queried, and the first returned row is appended. The table is then replaced by a copy sorted
    ''' by DSC_PRODUTO.
    ''' </summary>
    Private Sub VerificaProdLoja(ByRef frmShow As FrmShowAlert)
        Dim sAux As String = New String("")
        Dim sPesquisa As String = New String("")
        Dim sSelect As String = New String("")
        Dim sNome As String = New String("")
        Dim drA() As DataRow
        Dim dtAux As New DataTable

        Try

            ' The query text up to the @CODLOJA token is reused as a prefix, and a quoted store
            ' code and product filter are appended. If the token is absent, Substring throws and
            ' the error is rethrown below.
            sSelect = _sSelecao.Substring(0, _sSelecao.IndexOf("@CODLOJA"))

            For J As Integer = 0 To _dtProduto.Rows.Count - 1

                ' Progress shown in the message form on each row.
                _oMsg.lblMSG.Text = "Produto por Loja " & J & " De " & _dtProduto.Rows.Count - 1
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                sPesquisa = _dtProduto.Rows(J).Item("COD_PRODUTO").ToString
                ' sAux holds the last product handled, so consecutive rows with the same code are
                ' skipped; the rows must be grouped by product for this to avoid repeated checks.
                If sAux = String.Empty OrElse sAux <> sPesquisa Then
                    For k As Integer = 0 To _arrCodLoja.Count - 1
                        ' The row's own store already has data for this product.
                        If _arrCodLoja(k) <> _dtProduto.Rows(J).Item("COD_LOJA").ToString Then
                            ' Searches the in-memory table, so rows imported earlier in this loop
                            ' count as present and are not fetched twice.
                            If _dtProduto.Select("cod_produto = '" & sPesquisa & "' and cod_loja ='" & _arrCodLoja(k) & "'").Length = 0 Then
                                dtAux = New DataTable
                                _oComando.CommandText = sSelect
                                ' Single quotes in the store and product codes are doubled for the
                                ' SQL string literals.
                                _oComando.CommandText += "'" & CStr(_arrCodLoja(k)).Replace("'", "''") & "' AND TB_PRODUTO_ESTOQUE.COD_PRODUTO = '" & sPesquisa.Replace("'", "''") & "'"

                                If _oAdo.GenericReadSql(dtAux, _oComando, "ProdutoVer", Nothing, True) Then
                                    If dtAux.Rows.Count > 0 Then
                                        ' Only the first returned row is taken. The For bound was
                                        ' fixed when the loop began, so rows appended here are not
                                        ' visited by the outer loop.
                                        _dtProduto.ImportRow(dtAux.Rows(0))
                                    End If
                                End If
                            End If
                        End If
                    Next
                    sAux = sPesquisa
                End If
            Next

            ' sAux stays empty only when _dtProduto had no rows, and then the table is left as it
            ' was.
            If sAux <> String.Empty Then
                ' An empty filter selects every row, ordered by DSC_PRODUTO.
                drA = _dtProduto.Select(String.Empty, "DSC_PRODUTO")
                dtAux = New DataTable
                ' The new table copies column names and data types only, giving ImportRow a
                ' matching schema.
                For cont As Integer = 0 To _dtProduto.Columns.Count - 1
                    sNome = _dtProduto.Columns(cont).ColumnName
                    dtAux.Columns.Add(sNome, _dtProduto.Columns(cont).DataType)
                Next
                For I As Integer = 0 To drA.Length - 1
                    _oMsg.lblMSG.Text = "Unificando Produto " & I & " De " & drA.Length - 1
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    dtAux.ImportRow(drA(I))
                Next
                ' _dtProduto now refers to the sorted copy.
                _dtProduto = dtAux
            End If
        Catch ex As Exception
            Throw New Exception("VerificaProdLoja" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the selection state of the first row whose CODIGO matches to bmarca and returns True;
    ''' returns False when nothing matches or an error is shown.
    ''' </summary>
    Private Function VerificaProduto(ByVal bmarca As Boolean, ByVal sCodProd As String) As Boolean

        Try
            VerificaProduto = False
            For iLinha As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                If sCodProd = ProdutosDataGridView.Rows(iLinha).Cells("CODIGO").Value Then
                    ProdutosDataGridView.Rows(iLinha).Selected = bmarca
                    VerificaProduto = True
                    Exit For
                End If

            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sums the "Total" &amp; sCodLoja column over all rows into dValor, which is reset to zero
    ''' first. An empty sCodLoja sums the plain "Total" column, and a value that cannot be added
    ''' raises an error that is rethrown.
    ''' </summary>
    Private Sub VerTotal(ByVal sCodLoja As String, ByRef dValor As Decimal)

        Try
            dValor = 0
            For I As Integer = 0 To ProdutosDataGridView.RowCount - 1
                dValor = dValor + (ProdutosDataGridView.Rows(I).Cells("Total" & sCodLoja).Value)
            Next
        Catch ex As Exception
            Throw New Exception("VerTotal" & vbNewLine & ex.Message)
        End Try

    End Sub

    Private Sub FormCpa002_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Letters are converted to upper case before they reach the focused control; other
            ' characters pass unchanged.
            If Char.IsLetter(e.KeyChar) Then
                e.KeyChar = Char.ToUpper(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa002_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCpa002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyCode
                Case Keys.F3

                    ' F3 shows the name of the current grid column, only when the grid has focus
                    ' and a real row is current.
                    If Me.ActiveControl Is ProdutosDataGridView AndAlso ProdutosDataGridView.CurrentCell IsNot Nothing AndAlso ProdutosDataGridView.CurrentCell.RowIndex > -1 Then
                        MessageBox.Show(ProdutosDataGridView.Columns(ProdutosDataGridView.CurrentCell.ColumnIndex).Name)
                    End If

                Case Keys.F2

                    F2Button_Click(sender, New EventArgs)

                Case Keys.F7

                    F7Button_Click(sender, New EventArgs)

                Case Keys.F8

                    F8Button_Click(sender, New EventArgs)
                    ' Only F8 marks the key as handled; the other function keys still pass on to
                    ' the focused control.
                    e.Handled = True

                Case Keys.F9

                    F9Button_Click(sender, New EventArgs)

                Case Keys.F12

                    F12Button_Click(sender, New EventArgs)

                Case Keys.Menu       'Alt

                    ' Alt sets a flag that the next S press reads, making Alt then S a two-key
                    ' command.
                    _bAlt = True

                Case Keys.S         'S

                    If _bAlt AndAlso ProdutosDataGridView.Rows.Count > 0 Then
                        If MessageBox.Show(Me, "Confirma Limpeza dos Produtos com Quantidade para Compra Zerada?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                            LimpaProdZerado()
                        End If
                    End If
                    ' The flag is cleared after every S press, confirmed or not, so a later plain
                    ' S does nothing.
                    _bAlt = False

                ' F4, F5, F6, F10 and F11 are matched but do nothing here.
                Case Keys.F4

                Case Keys.F5

                Case Keys.F6

                Case Keys.F10

                Case Keys.F11

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa002_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Single-store typing into grid columns 7 and 8. A scratch TextBox is loaded with the cell
    ''' text, with either its whole text or no text selected. FormatVal.Valor applies the key, and
    ''' the result is written back to the cell. _iPosicao follows the caret across calls, and the
    ''' SEL cell is ticked when the new value is above zero.
    ''' </summary>
    Private Sub Loja_KeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim iMaxCaracter As Integer = 0
        Dim iCas As Integer = 0
        Dim oMaskedTextBox As New TextBox
        Dim sTipo As String = String.Empty

        Try

            If e.KeyChar <> CChar(ChrW(Keys.Enter)) Then
                ' Only the current cell, when selected and in column 7 or 8, is edited;
                ' iMaxCaracter below just keeps that column index.
                If ProdutosDataGridView.Enabled AndAlso ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Selected AndAlso (ProdutosDataGridView.CurrentCell.ColumnIndex = 7 OrElse ProdutosDataGridView.CurrentCell.ColumnIndex = 8) Then

                    iMaxCaracter = ProdutosDataGridView.CurrentCell.ColumnIndex
                    oMaskedTextBox.Text = CStr(ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Value)

                    ' When _bSel is set the whole text is selected, so the first key replaces the
                    ' value instead of appending to it.
                    If _bSel Then 'se estiver selecionado tudo
                        If ProdutosDataGridView.CurrentRow.Cells(iMaxCaracter).Value IsNot Nothing Then
                            oMaskedTextBox.SelectionLength = ProdutosDataGridView.CurrentRow.Cells(iMaxCaracter).Value.ToString.Length
                        Else
                            oMaskedTextBox.SelectionLength = 0
                        End If
                    Else
                        oMaskedTextBox.SelectionLength = 0
                        ' Without a comma the caret goes to the end; with one it goes to the
                        ' remembered _iPosicao.
                        If oMaskedTextBox.Text.IndexOf(",") < 0 Then
                            oMaskedTextBox.SelectionStart = oMaskedTextBox.Text.Length
                        Else
                            oMaskedTextBox.SelectionStart = _iPosicao
                        End If
                    End If

                    If ProdutosDataGridView.CurrentCell.ColumnIndex = 7 Then

                        Dim oCalc As New ProPublicas.CalcSugestao With {
                            .dEmbalagem = CDec(ProdutosDataGridView.CurrentRow.Cells("EMBALAGEM").Value),
                            .sCodUnidade = CStr(ProdutosDataGridView.CurrentRow.Cells("COD_UNIDADE").Value)
                        }
                        ' The decimal count for column 7 comes from FormatarSugestao using the
                        ' row's packaging and unit; a negative result is treated as zero, e.g. -1
                        ' becomes 0.
                        iCas = FormatarSugestao(oCalc)

                        Auxiliares.FormatVal.Valor(e, oMaskedTextBox, False, If(iCas < 0, 0, iCas))
                    Else

                        ' Column 8 uses the shared value decimal count.
                        Auxiliares.FormatVal.Valor(e, oMaskedTextBox, False, ProPublicas.iCasasVlr)

                    End If

                    ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Value = oMaskedTextBox.Text

                    ProdutosDataGridView.RefreshEdit()

                    ' Cleared after the first key so later keys edit the text instead of replacing
                    ' it.
                    _bSel = False

                    ' Backspace moves the remembered position back one place, and a digit or comma
                    ' moves it forward one; it is then floored at zero.
                    If e.KeyChar = ChrW(Keys.Back) Then
                        _iPosicao -= 1
                    ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = CChar(",") Then
                        _iPosicao += 1
                    End If

                    If _iPosicao < 0 Then
                        _iPosicao = 0
                    End If

                    ' Typing a positive value ticks the row's SEL cell; zero or less unticks it.
                    If ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Value > 0 Then
                        ProdutosDataGridView.CurrentRow.Cells("SEL").Value = True
                    Else
                        ProdutosDataGridView.CurrentRow.Cells("SEL").Value = False
                    End If

                    Exit Sub

                End If
                ' On a selected cell outside columns 7 and 8, the key is swallowed so it is not
                ' typed into the grid.
                If ProdutosDataGridView.Enabled AndAlso ProdutosDataGridView.CurrentRow.Cells(ProdutosDataGridView.CurrentCell.ColumnIndex).Selected Then
                    e.Handled = True
                End If
            Else
                ' Enter is always swallowed here.
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Loja_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ProdutoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoTextBox.KeyDown
        Dim dt As New DataTable
        Dim oFrmPrd As New FormbrowsePrd

        Try

            Select Case e.KeyValue
                ' Enter runs the product lookup unless the box is read-only. The key is always
                ' suppressed so it does not reach the text box.
                Case 13
                    If Not ProdutoTextBox.ReadOnly Then
                        Produto()
                    End If
                    e.SuppressKeyPress = True
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Produto KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs after every key, not only Enter, closing the message form held in _oMsg.
            Call Auxiliar.FechaShow(_oMsg)
        End Try

    End Sub

    Private Sub ProdutoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ProdutoTextBox.KeyPress

        Try
            ' Any typed key returns the box to a white background; sender is used late-bound.
            If sender.BackColor <> Color.White Then
                sender.BackColor = Color.White
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ProdutosDataGridView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutosDataGridView.KeyPress
        Try

            ' The keystroke goes to the multi-store or single-store handler according to the
            ' current mode.
            If bMultiloja Then
                Multiloja_KeyPress(e) ' Tratar quando tiver valor digitado
            Else
                Loja_KeyPress(e) ' Tratar quando tiver valor digitado
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCpa002_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
