' Searches for promotion tables, product lines and products, and loads what the user picks into
' the form's fields and product grid. PesquisaTabela reads the store's promotions and offers those
' matching the typed code in a browse window. It maps the chosen row's flags onto radio buttons,
' the eCommerce combo and the status label, then draws and fills the grid in line or product mode;
' when nothing matches, it can start a new table from a product selection. PesqLinha and
' PesqProduto each add one browsed item to the grid and refuse duplicates, and PreencheLinha
' appends a single line row. The methods share _oComando, _oAdo, _drPromo, _bAddProd and the _oMsg
' progress window, which they close themselves.
Imports clseCommerce
Imports Almevik
Imports Conexao.ADOSeven
Imports Conexao
Imports Sel001
Imports Auxiliares
Imports System.Linq

Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reset to False at the start of every PesquisaTabela call and set True only when the chosen
    ''' promotion's description contains "F+", compared in upper case.
    ''' </summary>
    Dim _bFarmais As Boolean

#Region "Private Functions"

    ''' <summary>
    ''' Returns True unless an exception reaches the outer Catch. It returns False when the browse
    ''' is cancelled or a multiloja promotion is refused, and also on the "No" answer, where Exit
    ''' Function returns the function's unassigned default of False.
    ''' </summary>
    Private Function PesquisaTabela() As Boolean
        Dim bResult As Boolean
        Dim ofrmBrowse As New FormbrowsePrd
        Dim dTbArquivos As New DataTable
        Dim dsRetorno As New DataSet
        Dim ocFrmSelProd As New Sel001.FrmSel001
        Dim sTipoTabela As String

        Try
            _bFarmais = False
            bResult = True
            ' Starts as "P" and changes only to "L" or "Q"; AlterarVisualGrid receives it only in
            ' the non-line branch, so there it is "P" or "Q".
            sTipoTabela = "P"

            ' Reset before the query, so a failed or empty read leaves 0; otherwise it is the row
            ' count returned for the store, e.g. 3 rows give 3.
            _iQtdPromo = 0
            _dtQtd = New DataTable
            _oComando.CommandText = CommandPromocao.PromoQtd(_sCodloja)
            If _oAdo.GenericReadSql(_dtQtd, _oComando, "QTD") Then
                If _dtQtd.Rows.Count > 0 Then
                    _iQtdPromo = _dtQtd.Rows.Count
                End If
            End If

            ' The trimmed code is used as the filter even when empty; the Else branch below then
            ' tells an empty code (no tables at all) from a typed code with no match (offer a new
            ' table).
            _oComando.CommandText = CommandPromocao.Promo(Trim(Tabela1TextBox.Text))
            If _oAdo.GenericReadSql(dTbArquivos, _oComando, "Promocao") AndAlso dTbArquivos.Rows.Count > 0 Then
                ' The screen and grid are cleared before the browse opens, so even a cancelled
                ' browse leaves an empty form rather than the previous promotion.
                LimpaTela(True)
                LimpaGrid()
                _drPromo = ofrmBrowse.BrowseTable(dTbArquivos, "Promoção", "M")
                If _drPromo Is Nothing Then
                    Tabela1TextBox.Select()
                    Return False
                Else
                    ' FLAG_SHARE is upper-cased here, so "m" or "M" is refused when bMultiloja is
                    ' False; the form has already been cleared at that point.
                    If _drPromo("FLAG_SHARE").ToString.ToUpper = "M" Then
                        If Not bMultiloja Then
                            MessageBox.Show(Me, "Promoção Multiloja Acesso Não Permitido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Tabela1TextBox.Select()
                            Return False
                        End If
                    End If

                    ' Kept True while the controls are filled from the row and set back to False
                    ' before the eCommerce handler is invoked directly.
                    _bPreenche = True
                    Tabela1TextBox.Text = _drPromo("cod_promocao").ToString
                    Tabela2TextBox.Text = _drPromo("dsc_promocao").ToString
                    If _drPromo("flag_identifica").ToString = "S" Then
                        SimRadioButton.Checked = True
                    Else
                        NaoRadioButton.Checked = True
                    End If
                    ' Each known flag_tabela value checks exactly one of five buttons: P Normal, F
                    ' PrecoFixo, M Compra, L Linha, Q Qtd. The comparisons are case-sensitive, and
                    ' any other value leaves the buttons as they were.
                    If _drPromo("flag_tabela").ToString = "P" Then
                        CompraRadioButton.Checked = False
                        NormalRadioButton.Checked = True
                        PrecoFixoRadioButton.Checked = False
                        LinhaRadioButton.Checked = False
                        QtdRadionButton.Checked = False
                    ElseIf _drPromo("flag_tabela").ToString = "F" Then
                        CompraRadioButton.Checked = False
                        NormalRadioButton.Checked = False
                        PrecoFixoRadioButton.Checked = True
                        LinhaRadioButton.Checked = False
                        QtdRadionButton.Checked = False
                    ElseIf _drPromo("flag_tabela").ToString = "M" Then
                        CompraRadioButton.Checked = True
                        NormalRadioButton.Checked = False
                        PrecoFixoRadioButton.Checked = False
                        LinhaRadioButton.Checked = False
                        QtdRadionButton.Checked = False
                    ElseIf _drPromo("flag_tabela").ToString = "L" Then
                        CompraRadioButton.Checked = False
                        NormalRadioButton.Checked = False
                        PrecoFixoRadioButton.Checked = False
                        LinhaRadioButton.Checked = True
                        QtdRadionButton.Checked = False
                    ElseIf _drPromo("flag_tabela").ToString = "Q" Then
                        CompraRadioButton.Checked = False
                        NormalRadioButton.Checked = False
                        PrecoFixoRadioButton.Checked = False
                        LinhaRadioButton.Checked = False
                        QtdRadionButton.Checked = True
                    End If
                    ' A DBNull date leaves the masked box as LimpaTela left it; only non-null
                    ' dates are formatted with DToC.
                    If _drPromo("dta_inival") IsNot System.DBNull.Value Then
                        InicioMaskedTextBox.Text = objDATA.DToC(CDate(_drPromo("dta_inival")))
                    End If
                    If _drPromo("dta_fimval") IsNot System.DBNull.Value Then
                        FinalMaskedTextBox.Text = objDATA.DToC(CDate(_drPromo("dta_fimval")))
                    End If
                    ' F selects final price and D selects discount; any other value, empty
                    ' included, selects the index mode.
                    If _drPromo("FLAG_PROMOCAO").ToString.ToUpper = "F" Then
                        PrecoFinalRadioButton.Checked = True
                    ElseIf _drPromo("FLAG_PROMOCAO").ToString.ToUpper = "D" Then
                        DescontoRadioButton.Checked = True
                    Else
                        IndiceRadioButton.Checked = True
                    End If



                    Dim idxSelecionado As Integer = -1
                    Dim sEcomm As String = ""

                    ' Index 0 is the default. "99999" picks index 1 when it exists; any other code
                    ' is looked up among the active entries, and the combo item whose text exactly
                    ' matches that entry's description is selected. If FindStringExact finds no
                    ' item, it returns -1 and the combo ends with no selection.
                    sEcomm = _drPromo("COD_ECOMMERCE").ToString.ToUpper.Trim
                    ComboBoxeCommerce.SelectedIndex = 0

                    If sEcomm <> String.Empty Then

                        If sEcomm = "99999" Then
                            If ComboBoxeCommerce.Items.Count > 1 Then
                                ComboBoxeCommerce.SelectedIndex = 1
                            End If
                        Else
                            idxSelecionado = -1

                            If oeCommerce.Ativos IsNot Nothing AndAlso oeCommerce.Ativos.Count > 0 Then
                                idxSelecionado = oeCommerce.Ativos.FindIndex(Function(p) p.Codigo = sEcomm)
                            End If


                            If idxSelecionado > -1 Then
                                ComboBoxeCommerce.SelectedIndex = ComboBoxeCommerce.FindStringExact(oeCommerce.Ativos(idxSelecionado).Descricao)
                            Else
                                Try
                                    ' Only for the message text, the code is swapped for the enum
                                    ' member whose description equals it. Any exception from this
                                    ' lookup is swallowed, so the warning still shows with the raw
                                    ' code.
                                    If clsEnum.ContainsFromDescription(Of Publicas.enumeCommerce)(sEcomm) Then
                                        sEcomm = clsEnum.ToEnumFromDescription(Of Publicas.enumeCommerce)(sEcomm).ToString
                                    End If
                                Catch ex As Exception
                                    'Não Precisa de tratamento

                                End Try

                                MessageBox.Show("eCommerce [" & sEcomm & "], não Localizado/Ativo !", "Atenção", MessageBoxButtons.OK,
                            MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                            End If
                        End If
                    End If


                    ' The box is checked for any selection above index 0. The surcharge field
                    ' needs final-price mode, an enabled combo and an index above 1, so "99999" at
                    ' index 1 checks the box but leaves the field disabled.
                    EcommCheckBox.Checked = ComboBoxeCommerce.SelectedIndex > 0
                    TextBoxECAcrescimo.Enabled = PrecoFinalRadioButton.Checked AndAlso ComboBoxeCommerce.Enabled AndAlso ComboBoxeCommerce.SelectedIndex > 1

                    ' PER_INDICE is shown through FormatDec with 2 decimal places.
                    PercTextBox.Text = objAUX.FormatDec(_drPromo("PER_INDICE"), 2, True)

                    ' Unlike the check above, this comparison has no ToUpper, so only an exact "M"
                    ' checks MultilojaRadioButton.
                    If _drPromo("FLAG_SHARE").ToString = "M" Then
                        MultilojaRadioButton.Checked = True
                    Else
                        LojaRadioButton.Checked = True
                    End If
                    ' Only "E", in either case, shows EXCLUIDA; every other status shows ATIVA.
                    If _drPromo("STATUS_PROMOCAO").ToString.ToUpper = "E" Then
                        StatusLabel.Text = "EXCLUIDA"
                    Else
                        StatusLabel.Text = "ATIVA"
                    End If
                    _bPreenche = False
                    ' Lets pending window messages from the control changes run before the handler
                    ' is called below.
                    System.Windows.Forms.Application.DoEvents()

                    ' The handler is called with Nothing for both sender and event args, so it
                    ' must not depend on either.
                    ComboBoxeCommerce_SelectionChangeCommitted(Nothing, Nothing)


                    ' Line tables draw the line grid and load lines. Other tables enable the
                    ' fields, draw the product grid, add the quantity setup when Qtd is checked,
                    ' restyle the grid with "P" or "Q", and load products.
                    If LinhaRadioButton.Checked Then   'Linha
                        sTipoTabela = "L"
                        DesenharLinha()
                        PesquisaLinha()
                    Else
                        Habilita()
                        DesenharProduto()
                        If QtdRadionButton.Checked Then
                            sTipoTabela = "Q"
                            Habilita_Quantidade()
                        End If
                        AlterarVisualGrid(sTipoTabela)
                        PesquisaProduto()
                    End If
                    HabilitaLinha(LinhaRadioButton.Checked, False)
                    ' The grid is left disabled after loading; the add paths below enable it only
                    ' around their fill and then restore this state.
                    ProdutoDataGridView.Enabled = False
                    ' IndexOf >= 0 matches "F+" anywhere in the description, e.g. "PROMO F+ LEVE"
                    ' sets the flag.
                    If _drPromo("dsc_promocao").ToUPPER.IndexOf("F+") >= 0 Then
                        _bFarmais = True
                    End If

                End If
            Else
                If Trim(Tabela1TextBox.Text) = String.Empty Then
                    MessageBox.Show("Não Existem Tabelas Cadastradas !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    Select Case MessageBox.Show("Inclui  Nova Tabela ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        Case Windows.Forms.DialogResult.Yes
                            ' On Yes, the grid columns are removed, the screen is reset and
                            ' _bAddTab is set before the product selection opens. A Nothing result
                            ' skips the fill, but the code still falls through to Habilita below.
                            ProdutoDataGridView.Columns.Clear()
                            IniciarTela(False)
                            _bAddTab = True
                            dsRetorno = SelecaodeProdutos()

                            If dsRetorno IsNot Nothing Then
                                ' Any previous progress window is closed before a new one opens;
                                ' the outer Finally closes this one on every exit.
                                Auxiliar.FechaShowAndNull(_oMsg)
                                _oMsg = New FrmShowAlert
                                _oMsg.lblMSG.Text = "Aguarde"
                                _oMsg.Show(Me)
                                _oMsg.Refresh()

                                Dim sProduto As String = ""
                                DesenharProduto()
                                _dtProduto = New DataTable
                                Dim bAlterouEnable As Boolean = False
                                If Not ProdutoDataGridView.Enabled Then
                                    bAlterouEnable = True
                                    ProdutoDataGridView.Enabled = True
                                End If
                                ProdutoDataGridView.SuspendLayout()
                                Try
                                    ' Every table in the returned DataSet is walked in order. The
                                    ' label updates at rows 0, 100, 200 and so on, showing e.g.
                                    ' "Produto 101 de 250" at row 100. sProduto keeps only the
                                    ' first product code seen across all tables.
                                    For inx = 0 To dsRetorno.Tables.Count - 1
                                        _dtProduto = dsRetorno.Tables(inx)
                                        For iInx = 0 To _dtProduto.Rows.Count - 1
                                            If iInx Mod 100 = 0 Then
                                                _oMsg.lblMSG.Text = "Produto " & iInx + 1 & " de " & _dtProduto.Rows.Count
                                                _oMsg.lblMSG.Refresh()
                                            End If
                                            If sProduto = String.Empty Then
                                                sProduto = _dtProduto.Rows(iInx)("COD_PRODUTO").ToString.Trim
                                            End If
                                            PreencheProduto(_dtProduto.Rows(iInx), False)
                                        Next
                                    Next
                                Catch ex As Exception
                                    ' Rethrown so the outer Catch shows the message and the method
                                    ' returns False. The Finally still calls PreencheProdutoFim
                                    ' with the first code, resumes layout and restores the
                                    ' disabled state.
                                    Throw
                                Finally
                                    ' The field is replaced with an empty table so it no longer
                                    ' points at the last table of the DataSet.
                                    _dtProduto = New DataTable
                                    PreencheProdutoFim(sProduto)
                                    ProdutoDataGridView.ResumeLayout()
                                    If bAlterouEnable Then
                                        ProdutoDataGridView.Enabled = False
                                        bAlterouEnable = False
                                    End If
                                End Try
                            End If
                        Case Else
                            LimpaTela(True)
                            LimpaGrid()
                            Exit Function
                    End Select
                End If
            End If

            ' Reached after a promotion is loaded or a new table is filled; focus then moves to
            ' the description box.
            Habilita()
            Tabela2TextBox.Select()

        Catch ex As Exception
            bResult = False
            MessageBox.Show(ex.Message, "Erro PesquisaTabela", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs on every exit, including the Return False paths and Exit Function, so no
            ' progress window stays open.
            Auxiliar.FechaShowAndNull(_oMsg)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Returns True only when a new line is added; a cancelled browse, a duplicate or no match
    ''' return False. Exceptions are rethrown as a plain Exception prefixed "Erro PesqLinha",
    ''' keeping only the message.
    ''' </summary>
    Private Function PesqLinha() As Boolean
        Dim bResult As Boolean
        Dim oBrowse As New FormbrowsePrd
        Dim dr As DataRow = Nothing
        Dim dtLinha As New DataTable
        Dim bJaExist As Boolean
        Dim bPesquisaLoja As Boolean
        Dim bAlterouEnable As Boolean
        Dim iCol As Integer
        Dim iLin As Integer
        Dim iLinAtual As Integer

        Try
            bResult = False
            bJaExist = False

            bPesquisaLoja = False
            bAlterouEnable = False

            _oComando.CommandText = CommandPromocao.Linha(True, Trim(DescricaoTextBox.Text))
            _oComando.Parameters.Clear()
            _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
            ' The query built with True is tried first; only when it fails or returns no rows is
            ' the False variant run. Both use @CODLOJA set from sCodLoja.
            If _oAdo.GenericReadSql(dtLinha, _oComando, "Produto") AndAlso dtLinha.Rows.Count > 0 Then
                bPesquisaLoja = True
            Else
                _oComando.CommandText = CommandPromocao.Linha(False, Trim(DescricaoTextBox.Text))
                _oComando.Parameters.Clear()
                _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                If _oAdo.GenericReadSql(dtLinha, _oComando, "Produto") Then
                    If dtLinha.Rows.Count > 0 Then
                        bPesquisaLoja = True
                    End If
                End If
            End If

            If bPesquisaLoja Then
                _bAddProd = True
                ' _bAddProd is set before the fill so PreencheLinha moves the current cell to the
                ' new row's DESCONTO cell.
                dr = oBrowse.BrowseTable(dtLinha, "Linha", "U")
                Auxiliar.FechaShowAndNull(_oMsg)
                If dr IsNot Nothing Then
                    ' Compares COD_LINHA_PRODUTO as text with each row's CODIGO cell; the index of
                    ' the first match goes to iLin.
                    If ProdutoDataGridView.Rows.Count > 0 Then
                        For iInx As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                            If dr("COD_LINHA_PRODUTO").ToString = ProdutoDataGridView.Rows(iInx).Cells("CODIGO").Value Then
                                bJaExist = True
                                iLin = iInx
                                Exit For
                            End If
                        Next
                    End If
                    If bJaExist = False Then
                        DescricaoTextBox.Text = dr("DSC_LINHA_PRODUTO").ToString
                        ' The grid is enabled only around PreencheLinha and is restored to
                        ' disabled afterwards if it was disabled before.
                        If Not ProdutoDataGridView.Enabled Then
                            bAlterouEnable = True
                            ProdutoDataGridView.Enabled = True
                        End If
                        PreencheLinha(dr)
                        If bAlterouEnable Then
                            ProdutoDataGridView.Enabled = False
                            bAlterouEnable = False
                        End If
                        LimpaTela(False)
                        bResult = True
                    Else
                        MessageBox.Show(Me, "A Linha já Pertence a Tabela de Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        ' On a duplicate, the current row is deselected and the current cell moves
                        ' to the same column of the existing row before F4Button_Click runs. This
                        ' needs a current row and cell to exist.
                        iLinAtual = ProdutoDataGridView.CurrentRow.Index
                        iCol = ProdutoDataGridView.CurrentCell.ColumnIndex
                        ProdutoDataGridView.Rows(iLinAtual).Selected = False
                        ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iLin).Cells(iCol)
                        F4Button_Click(New Object, New EventArgs)
                    End If
                End If
            Else
                Auxiliar.FechaShowAndNull(_oMsg)
                MessageBox.Show("Linha Não Localizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            Throw New Exception("Erro PesqLinha" & vbNewLine & ex.Message)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' The search goes through ProPublicas.PsqProduto with status "A", and the code reads dr and
    ''' bPesquisaLoja after the call as its results. Returns True only when a new product row is
    ''' added; errors are rethrown with the "Erro PesqProduto" prefix.
    ''' </summary>
    Private Function PesqProduto() As Boolean
        Dim bPesqOk As Boolean
        Dim oBrowse As New FormbrowsePrd
        Dim dr As DataRow = Nothing
        Dim dtProduto As New DataTable
        Dim bJaExist As Boolean
        Dim bPesquisaLoja As Boolean
        Dim bAlterouEnable As Boolean
        Dim iCol As Integer
        Dim iLin As Integer
        Dim iLinAtual As Integer
        Dim Padrao As New ProPublicas.PadraoSelecao

        Try
            bPesqOk = False

            bJaExist = False
            bAlterouEnable = False
            bPesquisaLoja = False

            'Não permitido alterar Produtos Inativos
            Padrao.sStatus = "A"

            Call ProPublicas.PsqProduto(Trim(DescricaoTextBox.Text), "A", False, Padrao, dr, _oComando, _sCodloja, bPesquisaLoja,,,,,, _bTecnica)

            Auxiliar.FechaShowAndNull(_oMsg)

            If dr IsNot Nothing Then
                _bAddProd = True
                If ProdutoDataGridView.Rows.Count > 0 Then
                    For iInx As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        ' Outside quantity mode, the same code counts as a duplicate. In quantity
                        ' mode, a row is a duplicate only if it has the same code and COMPRE = 1
                        ' and PAGUE = 1, so a row with COMPRE 3 and PAGUE 2 does not block adding
                        ' that product again.
                        If Not QtdRadionButton.Checked Then
                            If dr("COD_PRODUTO").ToString = ProdutoDataGridView.Rows(iInx).Cells("CODIGO").Value Then
                                bJaExist = True
                                iLin = iInx
                                Exit For
                            End If
                        Else
                            If dr("COD_PRODUTO").ToString = ProdutoDataGridView.Rows(iInx).Cells("CODIGO").Value AndAlso
                               ProdutoDataGridView.Rows(iInx).Cells("COMPRE").Value = 1 AndAlso
                                ProdutoDataGridView.Rows(iInx).Cells("PAGUE").Value = 1 Then
                                bJaExist = True
                                iLin = iInx
                                Exit For
                            End If
                        End If
                    Next
                End If
                If bJaExist = False Then
                    DescricaoTextBox.Text = dr("DSC_PRODUTO").ToString

                    Dim CodProd As String = ""

                    If Not ProdutoDataGridView.Enabled Then
                        bAlterouEnable = True
                        ProdutoDataGridView.Enabled = True
                    End If
                    ' The Finally calls PreencheProdutoFim with the code, resumes layout and
                    ' restores the disabled state even when PreencheProduto throws.
                    ProdutoDataGridView.SuspendLayout()
                    Try
                        CodProd = dr("cod_produto").ToString.Trim
                        PreencheProduto(dr, True)

                    Catch ex As Exception
                        Throw
                    Finally
                        PreencheProdutoFim(CodProd)
                        ProdutoDataGridView.ResumeLayout()
                        If bAlterouEnable Then
                            ProdutoDataGridView.Enabled = False
                            bAlterouEnable = False
                        End If

                    End Try
                    ' Runs only after a successful add: Valida first, then LimpaTela(False), then
                    ' PreencheTela.
                    Valida()
                    LimpaTela(False)
                    PreencheTela()
                    bPesqOk = True
                Else
                    MessageBox.Show(Me, "O Produto já Pertence a Tabela de Promoção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    iLinAtual = ProdutoDataGridView.CurrentRow.Index
                    iCol = ProdutoDataGridView.CurrentCell.ColumnIndex
                    ProdutoDataGridView.Rows(iLinAtual).Selected = False
                    ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iLin).Cells(iCol)
                    F4Button_Click(New Object, New EventArgs)
                End If
            Else
                Auxiliar.FechaShowAndNull(_oMsg)
                ' The not-found message is shown only when bPesquisaLoja is False after the
                ' search; focus returns to the description box either way.
                If Not bPesquisaLoja Then
                    MessageBox.Show("Produto Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                DescricaoTextBox.Select()
            End If

        Catch ex As Exception
            Throw New Exception("Erro PesqProduto" & vbNewLine & ex.Message)
        End Try
        Return bPesqOk
    End Function

    ''' <summary>
    ''' With bPesquisa True (the default), the row gets discount 0 and False in the fourth cell.
    ''' With False, the row's NRO_DESCONTO is used and the fourth cell is True. The discount passes
    ''' through FormatDec with 2 places and back to Decimal.
    ''' </summary>
    Private Sub PreencheLinha(drLinha As DataRow, Optional bPesquisa As Boolean = True)
        Dim dDescLin As Decimal = 0@
        Try
            If drLinha IsNot Nothing Then
                Dim iInx As Integer
                With drLinha
                    If bPesquisa Then
                        dDescLin = 0@
                    Else
                        dDescLin = .Item("NRO_DESCONTO")
                    End If
                    ProdutoDataGridView.Rows.Add(.Item("COD_LINHA_PRODUTO").ToString, .Item("DSC_LINHA_PRODUTO").ToString, Convert.ToDecimal(objAUX.FormatDec(dDescLin, 2, True)), Not bPesquisa)
                End With
                ' Only when _bAddProd is set does the selection move to the new last row's
                ' DESCONTO cell; the flag is then cleared, so later rows leave the selection
                ' alone. This needs a current cell to exist.
                If _bAddProd Then
                    iInx = ProdutoDataGridView.Rows.Count - 1
                    ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentCell.RowIndex).Selected = False
                    ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iInx).Cells("DESCONTO")
                    ProdutoDataGridView.Rows(iInx).Cells("DESCONTO").Selected = True
                    _bAddProd = False
                End If
            End If
        Catch ex As Exception
            ' Errors are shown rather than thrown, so a caller such as PesqLinha continues and
            ' still returns True.
            MessageBox.Show(ex.Message, "Erro PreencheLinha", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

End Class
