' Resets the promotion screen, turns its selections into SQL command text, and loads a promotion's
' lines or products into the grid. IniciarTela is the reset path: it puts the option groups back
' to their defaults, clears flags, calls LimpaTela and LimpaGrid, disables the grid and then calls
' Habilita. InserirLoja and Linhas only append command text to a StringBuilder passed in, so
' nothing runs until that text is executed. PesquisaLinha and PesquisaProduto need _drPromo set,
' reuse the shared _oComando, and replace _dtProduto before reading into it through _oAdo.
Imports System.Text
Imports Conexao
Imports Conexao.UTIL
Imports Conexao.ADOSeven
Imports Almevik
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas

Partial Public Class FormPrm001
    Inherits Form

#Region "Variaveis"
#End Region


#Region "Funções"

    Private Sub InicializaCampos()
        Try
            DescricaoTextBox.Enabled = True
            Tabela2TextBox.Enabled = True
            Panel1.Enabled = True
            Panel2.Enabled = True
            Panel3.Enabled = True
            InicioMaskedTextBox.Enabled = True
            FinalMaskedTextBox.Enabled = True
            ' The e-commerce combo is usable only when oeCommerce.Ativos exists and holds at least
            ' one entry, and EcommCheckBox follows the combo.
            ComboBoxeCommerce.Enabled = (oeCommerce.Ativos IsNot Nothing AndAlso oeCommerce.Ativos.Count > 0)
            EcommCheckBox.Enabled = ComboBoxeCommerce.Enabled
            ' Needs final-price mode, an enabled combo and a selection past index 1. Index 2 with
            ' PrecoFinalRadioButton checked enables the box; index 0 or 1 never does.
            TextBoxECAcrescimo.Enabled = PrecoFinalRadioButton.Checked AndAlso ComboBoxeCommerce.Enabled AndAlso ComboBoxeCommerce.SelectedIndex > 1
            ' LojaPanel stays disabled here whatever the other settings are.
            LojaPanel.Enabled = False
            F7Button.Enabled = True
            F6Button.Enabled = True
            F5Button.Enabled = True
            F4Button.Enabled = True
            F3Button.Enabled = True

            PrecoFinalRadioButton.Enabled = True
            DescontoRadioButton.Enabled = True
            IndiceRadioButton.Enabled = True
            ' IndiceRadioButton was enabled just above, so in practice only its Checked state
            ' decides this.
            PercTextBox.Enabled = IndiceRadioButton.Enabled AndAlso IndiceRadioButton.Checked
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro inicializaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' bInicio is passed on to LimpaTela. True also clears the table codes, grid rows, dates and
    ''' store scope. False clears only the labels and the description.
    ''' </summary>
    Private Sub IniciarTela(bInicio As Boolean)
        Try
            ' _bWin makes this block run once. The first call enables the table boxes, focuses
            ' Tabela1TextBox and calls TabWindows between refreshes. Later calls skip it.
            If Not _bWin Then
                If Not Tabela1TextBox.Enabled Then Tabela1TextBox.Enabled = True
                If Not Tabela2TextBox.Enabled Then Tabela2TextBox.Enabled = True
                Tabela1TextBox.Focus()
                Tabela1TextBox.Select()
                Refresh()
                Application.DoEvents()
                Auxiliares.Auxiliar.TabWindows()
                Refresh()
                Application.DoEvents()
                _bWin = True
            End If
            ' The grid back to its first column while a row stands: the radios below (a line table's) and
            ' LimpaGrid clear its columns, and Mono's grid, scrolled sideways by F4, would then paint the
            ' columns before the first one shown, which are gone.
            If ProdutoDataGridView.RowCount > 0 Then ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(Colunas.Codigo)
            ' Option defaults: Normal, Não and Desconto end up checked; Compra, PrecoFixo, Linha
            ' and Qtd end up unchecked.
            CompraRadioButton.Checked = False
            NormalRadioButton.Checked = True
            PrecoFixoRadioButton.Checked = False
            LinhaRadioButton.Checked = False
            QtdRadionButton.Checked = False
            NaoRadioButton.Checked = True
            DescontoRadioButton.Checked = True

            ' Selection and fill flags are cleared before the screen and grid are emptied.
            _bSel = False
            _bPreenche = False
            _bRenvotra = False
            LimpaTela(bInicio)
            LimpaGrid()
            ' Out of navigation mode, as the form opens: a table saved from the grid left it on, and F4 on the next
            ' table then turned it off instead of into the grid.
            ProdutoDataGridView.Enabled = False
            ' Habilita runs only after everything is cleared, and focus then goes back to the
            ' first table code.
            Habilita()
            Tabela1TextBox.Focus()
            Tabela1TextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciarTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' With a new table (_bAddTab) on a single-store setup, one insert links the current store.
    ''' Otherwise SelecionaLoja fills arrDeleteLoja, every store there that is missing from
    ''' _arrSelect gets a delete, and inserts follow when LojaRadioButton is checked. The result is
    ''' False only after an exception, once the message has been shown.
    ''' </summary>
    Private Function InserirLoja(ByRef sbComando As StringBuilder) As Boolean
        Dim arrDeleteLoja As New ArrayList
        Dim arrDelete As New List(Of String)
        Dim bAchei As Boolean = False

        Try
            InserirLoja = True

            If _bAddTab = True AndAlso Not ProPublicas.bMultiloja Then
                sbComando.AppendLine(CommandPromocao.InsertPromoLoja(ProPublicas.sCodLoja, Trim(Tabela1TextBox.Text)))
            Else
                SelecionaLoja(arrDeleteLoja, True)

                ' Matching uses exact ToString text, so "1" and "01" count as different. Example:
                ' arrDeleteLoja {01,02,03} with _arrSelect {02} gives arrDelete {01,03}.
                For l As Integer = 0 To arrDeleteLoja.Count - 1
                    bAchei = False

                    For j As Integer = 0 To _arrSelect.Count - 1
                        If _arrSelect(j).ToString = arrDeleteLoja(l).ToString Then
                            bAchei = True
                            Exit For
                        End If
                    Next
                    If Not bAchei Then arrDelete.Add(arrDeleteLoja(l).ToString)
                Next

                ' The delete text is appended even when arrDelete is empty.
                sbComando.AppendLine(CommandPromocao.DeletePromoLoja(arrDelete, Trim(Tabela1TextBox.Text)))

                ' With stores selected, each selected code is inserted, trimmed. With none
                ' selected, only the current store is inserted. When LojaRadioButton is unchecked,
                ' this branch inserts nothing.
                If LojaRadioButton.Checked AndAlso (_arrSelect.Count >= 1) Then
                    For loja As Integer = 0 To _arrSelect.Count - 1
                        sbComando.AppendLine(CommandPromocao.InsertPromoLoja(Trim(CStr(_arrSelect(loja))), Trim(Tabela1TextBox.Text)))
                    Next
                ElseIf LojaRadioButton.Checked Then
                    sbComando.AppendLine(CommandPromocao.InsertPromoLoja(ProPublicas.sCodLoja, Trim(Tabela1TextBox.Text)))
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro InserirLoja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            InserirLoja = False
        End Try
    End Function

    Private Sub LimpaTela(bInicio As Boolean)
        Dim bCom As Boolean = ProdutoDataGridView.Enabled

        Try
            ' A full reset happens only when bInicio is True.
            If bInicio Then
                Tabela1TextBox.Enabled = True
                Tabela1TextBox.Text = String.Empty
                Tabela2TextBox.Text = String.Empty
                ' Back to the first column while a row stands, as in IniciarTela.
                If ProdutoDataGridView.RowCount > 0 Then ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(Colunas.Codigo)
                ProdutoDataGridView.Rows.Clear()
                _drPromo = Nothing
                _dtProduto = New DataTable
                Tabela1TextBox.Select()
                LojaRadioButton.Checked = True
                PercTextBox.Text = "0,00"
                _bF3 = False
                _bAddTab = False
                InicioMaskedTextBox.Clear()
                FinalMaskedTextBox.Clear()

                ' Store scope ends as Multiloja on a multi-store setup and as Loja otherwise.
                If ProPublicas.bMultiloja Then
                    MultilojaRadioButton.Checked = True
                Else
                    LojaRadioButton.Checked = True
                End If
                ' Setting SelectedIndex in code does not raise SelectionChangeCommitted in
                ' WinForms, so the handler is called directly to apply the index-0 state.
                ComboBoxeCommerce.SelectedIndex = 0
                ComboBoxeCommerce_SelectionChangeCommitted(Nothing, Nothing)
                StatusLabel.Text = String.Empty
            End If

            ' These lines run for both values of bInicio.
            FabricanteLabel.Text = String.Empty
            Atributo1Label.Text = String.Empty
            Atributo2Label.Text = String.Empty
            LinhaLabel.Text = String.Empty
            DescricaoTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Habilita", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when columns exist. Rows are removed before columns, which leaves the grid with no
    ''' layout until the next fill rebuilds it.
    ''' </summary>
    Private Sub LimpaGrid()
        Try
            If ProdutoDataGridView.ColumnCount > 0 Then
                ProdutoDataGridView.Rows.Clear()
                ProdutoDataGridView.Columns.Clear()
                ProdutoDataGridView.Refresh()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A checked row with Desconto above 0 becomes an "A" insert. Otherwise, when a stored
    ''' promotion is loaded, the user confirms the row: Yes deletes it and marks the promotion "B",
    ''' No re-inserts it like a checked row. On a new promotion the other rows add nothing. Errors
    ''' are rethrown wrapped, not shown.
    ''' </summary>
    Private Function Linhas(ByVal sbComando As StringBuilder) As Boolean
        Dim sCodLinha As String = String.Empty
        Dim bPrim As Boolean = True

        Try
            _oComando.CommandText = String.Empty

            For linha As Integer = 0 To ProdutoDataGridView.RowCount - 1

                If CBool(ProdutoDataGridView.Rows(linha).Cells("CHK").Value) _
                               AndAlso ProdutoDataGridView.Rows(linha).Cells("Desconto").Value > 0 Then
                    sbComando.AppendLine(CStr(CommandPromocao.InsertLinha(Tabela1TextBox.Text, CStr(ProdutoDataGridView.Rows(linha).Cells("CODIGO").Value), "A", CStr(Convert.ToDecimal(ProdutoDataGridView.Rows(linha).Cells("DESCONTO").Value)))))
                Else

                    If _drPromo IsNot Nothing Then
                        If MessageBox.Show("Confirma Exclusão da Linha " & ProdutoDataGridView.Rows(linha).Cells("Linha").Value & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            ' bPrim is True only for the first deletion in the batch and False for
                            ' each one after it.
                            sbComando.AppendLine(CommandPromocao.DeleteLinha(CStr(ProdutoDataGridView.Rows(linha).Cells("CODIGO").Value), CStr(_drPromo!COD_PROMOCAO), Trim(ProPublicas.sCodLoja), bPrim))
                            bPrim = False
                            sbComando.AppendLine(CommandPromocao.UpdatePromo("B", CStr(_drPromo!COD_PROMOCAO), String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, 0D, String.Empty))
                            ' Codes are joined with no separator, so rows 12 and 34 are logged as
                            ' "1234".
                            sCodLinha = sCodLinha & ProdutoDataGridView.Rows(linha).Cells("CODIGO").Value
                        Else
                            sbComando.AppendLine(CStr(CommandPromocao.InsertLinha(Tabela1TextBox.Text, CStr(ProdutoDataGridView.Rows(linha).Cells("CODIGO").Value), "A", CStr(Convert.ToDecimal(ProdutoDataGridView.Rows(linha).Cells("DESCONTO").Value)))))
                        End If
                    End If
                End If
            Next

            ' The new-table flag is dropped once the line commands are built.
            If _bAddTab Then _bAddTab = False

            If sCodLinha <> String.Empty Then
                ' The deleted line codes are logged as an "M" record, dated with the company
                ' billing date, only if at least one line was deleted.
                Registra_Ocor("As Linhas Deletadas da Promoção " & Tabela1TextBox.Text & " São : " & sCodLinha, objDATA.DToST(CDate(drEmpresa!DTA_FATURAMENTO), False), ProPublicas.sCodLoja, "M", Tabela1TextBox.Text, ProPublicas.sUser, Nothing)
            End If
            Linhas = True

        Catch ex As Exception
            Linhas = False
            Throw New Exception("Erro Linhas" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the lines of _drPromo's COD_PROMOCAO into a new _dtProduto and passes each row to
    ''' PreencheLinha. If _drPromo is Nothing, the field access throws, the message is shown, and
    ''' the function returns its default False.
    ''' </summary>
    Private Function PesquisaLinha() As Boolean
        Dim bLimp As Boolean = False

        Try
            _dtProduto = New DataTable
            _oComando.CommandText = CommandPromocao.Linha_Promocao()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODPROMOCAO", _drPromo!COD_PROMOCAO)
            End With

            If _oAdo.GenericReadSql(_dtProduto, _oComando, "Produto") AndAlso _dtProduto.Rows.Count > 0 Then

                ' The fill runs with the grid enabled, and a grid that was disabled before is
                ' disabled again afterwards.
                If ProdutoDataGridView.Enabled = False Then
                    bLimp = True
                    ProdutoDataGridView.Enabled = True
                End If
                For i As Integer = 0 To _dtProduto.Rows.Count - 1
                    PreencheLinha(_dtProduto.Rows(i), False)
                Next

                If bLimp Then
                    ProdutoDataGridView.Enabled = False
                    bLimp = False
                End If
            End If
            ' Returns True even when the query finds no rows.
            PesquisaLinha = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PesquisaLinha", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Shows a wait box, reads the products for the promotion and _sCodloja, fills the grid row by
    ''' row, then finishes with PreencheProdutoFim.
    ''' </summary>
    Private Function PesquisaProduto() As Boolean
        Dim CodProduto As String
        Dim bLimp As Boolean = False

        Try
            ' Any earlier alert is closed before a new one opens. The outer Finally closes this
            ' one, so it does not stay open after the call.
            FechaShowAndNull(_oMsg)

            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando !"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            _dtProduto = New DataTable
            _oComando.CommandText = CommandPromocao.Produto_Promocao()
            With _oComando.Parameters
                .Clear()
                .AddWithValue("@CODPROMOCAO", _drPromo!COD_PROMOCAO)
                .AddWithValue("@CODLOJA", _sCodloja)
            End With

            If _oAdo.GenericReadSql(_dtProduto, _oComando, "Produto") AndAlso _dtProduto.Rows.Count > 0 Then
                CodProduto = ""

                If ProdutoDataGridView.Enabled = False Then
                    bLimp = True
                    ProdutoDataGridView.Enabled = True
                End If

                ' Layout is suspended for the whole loop and resumed in the inner Finally, even if
                ' a row fails.
                ProdutoDataGridView.SuspendLayout()
                Try
                    For i As Integer = 0 To _dtProduto.Rows.Count - 1
                        ' The label updates every 500 rows. With 1200 rows it shows "Produto 1 de
                        ' 1200", "Produto 501 de 1200" and "Produto 1001 de 1200".
                        If i Mod 500 = 0 Then
                            _oMsg.lblMSG.Text = "Produto " & CStr(i + 1) & " de " & _dtProduto.Rows.Count
                            _oMsg.lblMSG.Refresh()
                        End If

                        ' CodProduto keeps the trimmed code of the first row and ignores the rest.
                        If CodProduto = String.Empty Then
                            CodProduto = _dtProduto.Rows(i)("COD_PRODUTO").ToString.Trim
                        End If

                        PreencheProduto(_dtProduto.Rows(i), False)

                    Next
                Catch ex As Exception
                Finally
                    ' An error inside the loop is caught and dropped, so the fill stops at the
                    ' failing row. This call still receives the first row's code, and the grid
                    ' state is restored below.
                    PreencheProdutoFim(CodProduto)
                    ProdutoDataGridView.ResumeLayout()
                End Try

                If bLimp Then
                    ProdutoDataGridView.Enabled = False
                    bLimp = False
                End If
            End If
            PesquisaProduto = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            FechaShowAndNull(_oMsg)
        End Try
    End Function

#End Region

End Class
