' Lets an operator review one cashier's cash movements and sales for a date, change the payment
' method or card administrator of single rows, and write those changes back together with matching
' adjustments to the cash totals. On load the form connects and fills the filter combos, then
' calls Primeiro, which queries both sources, builds the grid columns once through Desenhar and
' appends rows through AlimentaGrid. F3 repeats that path with the filters applied. Edits are
' limited to the two combo columns and set _bAlterado, which F9 and F12 consult. F12 compares each
' row's chosen descriptions with the original codes kept in hidden columns, then calls
' UpdateMeioPgt and UpdateCartao, which build batches from ComandoClass and the StringCaixa
' helpers and log an occurrence. Most queries and updates share _oComando, so each step replaces
' its CommandText before running.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports Almevik.StringConexao
Imports Almevik.Publicas
Imports Almevik.ProPublicas
Imports Almevik.PROFPDV
Imports TorneRia

Public Class FormAcerto
    ''' <summary>
    ''' Shared data-access helper; every read and write in the form goes through GenericReadSql or
    ''' GenericExecSqlNonQuery on this instance.
    ''' </summary>
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Single command reused by nearly every query and update; ConectarLocal opens its connection
    ''' in Load, and each method overwrites CommandText (updates also clear Parameters) before
    ''' executing, so calls must not interleave.
    ''' </summary>
    Private _oComando As New GenericCommand
    ''' <summary>
    ''' Becomes True when the first permitted cell edit begins and is set back to False only in
    ''' Load; F9 asks for confirmation and F12 saves only while it is True.
    ''' </summary>
    Private _bAlterado As Boolean = Nothing
    ''' <summary>
    ''' Date/text conversion helper used for grid dates (DToST), occurrence texts (SToCT) and
    ''' cancellation notes (DToCT).
    ''' </summary>
    Private _oData As New Auxiliares.Data()
    ''' <summary>
    ''' Cashier code that filters every MovCaixa and Vendas query and is written as
    ''' sCOD_USUARIO_SISTEMA in the totals updates.
    ''' </summary>
    Public _sCaixa As String = New Char() {}
    ''' <summary>
    ''' Movement date passed unchanged to every MovCaixa and Vendas query.
    ''' </summary>
    Public _sData As String = New Char() {}
    ''' <summary>
    ''' User recorded with each occurrence that UpdateCartao and UpdateMeioPgt log.
    ''' </summary>
    Public _sUsuario As String = New Char() {}
    ''' <summary>
    ''' Default administrator description: Desenhar fills it with the first DSC_CARTAO returned when
    ''' it is still empty, and CellValueChanged copies it into any row whose espécie becomes CARTÃO.
    ''' </summary>
    Public _sCartao As String = New Char() {}
    ''' <summary>
    ''' Administrators loaded by Desenhar; StringCaixaVenda looks up COD_BANCO here by description,
    ''' so the table holds data only after the grid has been built once.
    ''' </summary>
    Private _dtAdm As New DataTable()
    ''' <summary>
    ''' Positions of the EspecieComboBox items as Load adds them. Indices 1 to 3 equal the
    ''' MeioPagamento codes, so they pass through unchanged, while Outros (4) and piX (5) are
    ''' remapped to codes 5 and 12. Desenhar also sends the member names, uppercased, as the
    ''' descriptions for the espécie list, so renaming a member changes that query.
    ''' </summary>
    Enum SelMeioPgt
        Todos = 0
        Dinheiro = 1
        Cheque = 2
        Cartão = 3
        Outros = 4
        piX = 5
    End Enum

    ''' <summary>
    ''' Refreshes the grid from the Tipo, Espécie, Operação and number filters. The tipo decides
    ''' which source is queried and which movement letters are passed: 'Q' for quitação, 'E'/'S' for
    ''' sangria, and for sales 'Q' on Entrada and 'D' on Saída. Both result tables are appended
    ''' through AlimentaGrid and then sorted.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click

        Dim sNroVenda As String = New Char() {}
        Dim sMovimento As String = New Char() {}
        Dim sEspecie As String = New Char() {}
        Dim dtMovimentacao As New DataTable()
        Dim dtVenda As New DataTable()

        Try

            ' Only rows are cleared and the columns stay, so Desenhar below does nothing after the
            ' first load and the combo lists built then are reused.
            If (MovimentacaoDataGridView.Rows.Count > 0) Then
                MovimentacaoDataGridView.Rows.Clear()
            End If

            If (EspecieComboBox.SelectedIndex <> 0) Then
                sEspecie = EspecieComboBox.SelectedIndex.ToString
                ' The string is compared with the enum numerically under late conversion, so "5"
                ' matches piX and "4" matches Outros.
                If (sEspecie = FormAcerto.SelMeioPgt.piX) Then
                    sEspecie = FormAcerto.MeioPagamento.PIX
                ElseIf (sEspecie = FormAcerto.SelMeioPgt.Outros) Then
                    sEspecie = FormAcerto.MeioPagamento.Outros
                End If
            End If
            Select Case (TipoComboBox.SelectedIndex)

                ' Quitação reads only 'Q' movements from the cash table; a typed or chosen number
                ' narrows the query to that movement, and an empty box leaves sNroVenda empty.
                Case FormAcerto.SelTipo.Quitacao 'Quitação

                    sMovimento = "'Q'"

                    If NroMovComboBox.Text.Trim() <> String.Empty Then
                        sNroVenda = NroMovComboBox.Text.Trim()
                    End If

                    ' TipoComboBox passes True in this argument when it fills NroMovComboBox from
                    ' the same builder.
                    _oComando.CommandText = ComandoClass.MovCaixa(_sCaixa, sCodLoja, _sData, sMovimento, sEspecie, False, sNroVenda)

                    _oAdo.GenericReadSql(dtMovimentacao, _oComando, "TB_CAIXA", Nothing, True)


                ' Operação maps Todas to 'E','S', Saída to 'S' and Entrada to 'E'; the number box
                ' is not read for sangria.
                Case FormAcerto.SelTipo.Sangria 'Sangria
                    If (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Todas) Then
                        sMovimento = "'E','S'"
                    ElseIf (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Saida) Then
                        sMovimento = "'S'"
                    ElseIf (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Entrada) Then
                        sMovimento = "'E'"
                    End If

                    _oComando.CommandText = ComandoClass.MovCaixa(_sCaixa, sCodLoja, _sData, sMovimento, sEspecie, False, String.Empty)

                    _oAdo.GenericReadSql(dtMovimentacao, _oComando, "TB_CAIXA", Nothing, True)


                ' For sales, Entrada maps to 'Q' and Saída to 'D'; with Todas no movement letter
                ' is passed.
                Case FormAcerto.SelTipo.Venda

                    If (OperacaoComboBox.SelectedIndex <> 0) Then
                        If (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Entrada) Then
                            sMovimento = "'Q'"
                        ElseIf (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Saida) Then
                            sMovimento = "'D'"
                        End If
                    End If

                    If NroMovComboBox.Text.Trim() <> String.Empty Then
                        sNroVenda = NroMovComboBox.Text.Trim()
                    End If

                    _oComando.CommandText = ComandoClass.Vendas(_sCaixa, sCodLoja, _sData, sEspecie, False, sNroVenda, sMovimento)

                    _oAdo.GenericReadSql(dtVenda, _oComando, "TB_VENDA", Nothing, True)


                Case Else

                    NroMovComboBox.Text = String.Empty
                    If (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Todas) Then
                        sMovimento = "'E','S'"
                    ElseIf (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Saida) Then
                        sMovimento = "'S'"
                    ElseIf (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Entrada) Then
                        sMovimento = "'E'"
                    End If

                    _oComando.CommandText = ComandoClass.MovCaixa(_sCaixa, sCodLoja, _sData, sMovimento, sEspecie, False, String.Empty)

                    _oAdo.GenericReadSql(dtMovimentacao, _oComando, "TB_CAIXA", Nothing, True)

                    ' The letters are recomputed for the sales query, with Entrada giving 'Q',
                    ' Saída 'D' and Todas none.
                    If (OperacaoComboBox.SelectedIndex <> 0) Then
                        If (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Entrada) Then
                            sMovimento = "'Q'"
                        ElseIf (OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Saida) Then
                            sMovimento = "'D'"
                        End If
                    Else
                        sMovimento = String.Empty
                    End If

                    _oComando.CommandText = ComandoClass.Vendas(_sCaixa, sCodLoja, _sData, sEspecie, False, String.Empty, sMovimento)

                    _oAdo.GenericReadSql(dtVenda, _oComando, "TB_VENDA", Nothing, True)

            End Select

            ''Desenhando DataGridView
            Desenhar()

            'Alimentando Grid 
            AlimentaGrid(dtMovimentacao)
            AlimentaGrid(dtVenda)

            ' Column 8 is DTA_HRA_VENDA, which holds DToST text, so rows from both sources are
            ' interleaved by that text; focus then goes to column 4, the espécie combo, of the
            ' first row.
            If (MovimentacaoDataGridView.Rows.Count > 0) Then
                MovimentacaoDataGridView.Sort(MovimentacaoDataGridView.Columns(8), System.ComponentModel.ListSortDirection.Ascending)
                MovimentacaoDataGridView.CurrentCell = MovimentacaoDataGridView.Rows(0).Cells(4)
                MovimentacaoDataGridView.Select()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form, asking first when an edit has begun. Disabling the button makes the Enabled
    ''' check at the top reject a second call while this one runs, and Finally re-enables it even
    ''' after a No answer, because Exit Sub inside Try still runs Finally.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            If Not F9Button.Enabled Then
                Exit Sub
            Else
                F9Button.Enabled = False
                If _bAlterado Then
                    If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If

                Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If F9Button.Enabled = False Then
                F9Button.Enabled = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Saves the edits, but only when _bAlterado is set and the user confirms; otherwise nothing
    ''' happens and the form stays open. For each row it resolves the displayed espécie and
    ''' administrator descriptions to codes and updates only those that differ from the hidden
    ''' original codes, then closes the form.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim sCodCrt As String = New Char() {}
        Dim sCodMPt As String = New Char() {}
        Dim oRows As DataGridViewRow = Nothing
        Dim iCount As Integer = 0

        Try

            If Not F12Button.Enabled Then
                Exit Sub
            Else
                F12Button.Enabled = False
                If _bAlterado Then
                    If MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                        ' Rows are handled in grid order and each row's update runs separately; if
                        ' one fails the loop exits, leaving earlier rows saved, later rows
                        ' untouched and the form open.
                        For iCount = 0 To MovimentacaoDataGridView.Rows.Count - 1

                            oRows = MovimentacaoDataGridView.Rows(iCount)

                            ' An empty code means no description matched or the lookup failed, and
                            ' the row's payment method is then left alone.
                            sCodMPt = PegaMeioPgt(oRows.Cells(FormAcerto.Colunas.DSC_MEIO_PAGTO).Value.TRIM())

                            If sCodMPt <> String.Empty Then
                                If sCodMPt <> oRows.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim() Then

                                    If Not UpdateMeioPgt(sCodMPt, iCount) Then
                                        Exit Sub
                                    End If
                                    ' Recording the new code as the baseline means that, if a
                                    ' later row fails and F12 is pressed again, this row is not
                                    ' written a second time.
                                    oRows.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).Value = sCodMPt

                                End If
                            End If

                            ' Administrator changes are checked only for rows that loaded with a
                            ' bank code; a sale entry switched to Cartão in this session gets its
                            ' administrator through the title StringCaixaVenda inserts, not here.
                            If oRows.Cells(FormAcerto.Colunas.COD_BANCO_ANT).Value.TRIM() <> String.Empty Then

                                ''Pegando Código Do Cartão 
                                sCodCrt = PegaBandeiraCartao(oRows.Cells(FormAcerto.Colunas.DSC_CARTAO).Value.TRIM())

                                If sCodCrt <> String.Empty Then
                                    If sCodCrt <> oRows.Cells(FormAcerto.Colunas.COD_BANCO_ANT).value.trim() Then

                                        If Not UpdateCartao(sCodCrt, iCount) Then
                                            Exit Sub
                                        End If
                                        ' Same baseline update as for the payment code, so a
                                        ' repeated F12 skips this row.
                                        oRows.Cells(FormAcerto.Colunas.COD_BANCO_ANT).Value = sCodCrt

                                    End If
                                End If

                            End If

                            oRows = Nothing
                        Next
                    Else
                        Exit Sub
                    End If

                    ' Reached only when no row update failed.
                    Sair()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If F12Button.Enabled = False Then
                F12Button.Enabled = True
            End If
        End Try

    End Sub

    Private Sub TipoComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TipoComboBox.SelectedIndexChanged

        Dim dtNro As New DataTable
        Dim sEspecie As String = String.Empty

        Try
            ' Drops the previous binding so the list reflects only the new tipo.
            If (NroMovComboBox.Items.Count > 0) Then
                NroMovComboBox.DataSource = Nothing
            End If

            If (EspecieComboBox.SelectedIndex <> 0) Then
                sEspecie = EspecieComboBox.SelectedIndex.ToString
                If (sEspecie = FormAcerto.SelMeioPgt.piX) Then
                    sEspecie = FormAcerto.MeioPagamento.PIX
                ElseIf (sEspecie = FormAcerto.SelMeioPgt.Outros) Then
                    sEspecie = FormAcerto.MeioPagamento.Outros
                End If
            End If

            Select Case (TipoComboBox.SelectedIndex)

                ' Quitação numbers come from the cash table, filtered by 'Q' and the current
                ' espécie.
                Case FormAcerto.SelTipo.Quitacao

                    NroMovComboBox.Enabled = True
                    _oComando.CommandText = ComandoClass.MovCaixa(_sCaixa, sCodLoja, _sData, "'Q'", sEspecie, True, String.Empty)

                    _oAdo.GenericReadSql(dtNro, _oComando, "TB_CAIXA", Nothing, True)
                    ' With no rows the combo stays unbound, and the user can still type a number.
                    If dtNro.Rows.Count <> 0 Then
                        With NroMovComboBox
                            .DataSource = dtNro
                            .DisplayMember = "NRO_MOVCAIXA"
                            .ValueMember = "NRO_MOVCAIXA"
                        End With
                    End If

                    OperacaoComboBox.SelectedText = String.Empty
                    ' Operação is disabled because F3 does not read it for Quitação.
                    OperacaoComboBox.Enabled = False


                    NroMovComboBox.Select()

                ' F3 ignores the number for sangria, so the box is disabled and the operation
                ' choice takes focus.
                Case FormAcerto.SelTipo.Sangria

                    NroMovComboBox.DataSource = Nothing
                    NroMovComboBox.Enabled = False
                    OperacaoComboBox.Enabled = True
                    OperacaoComboBox.Select()

                ' Venda uses both filters; SelectedIndex -1 after binding leaves the number blank,
                ' so F3 lists every sale unless one is picked.
                Case FormAcerto.SelTipo.Venda

                    NroMovComboBox.Enabled = True
                    OperacaoComboBox.Enabled = True
                    _oComando.CommandText = ComandoClass.Vendas(_sCaixa, sCodLoja, _sData, sEspecie, True, String.Empty, String.Empty)

                    _oAdo.GenericReadSql(dtNro, _oComando, "TB_VENDAS", Nothing, True)
                    If dtNro.Rows.Count <> 0 Then
                        With NroMovComboBox
                            .DataSource = dtNro
                            .DisplayMember = "NRO_MOVCAIXA"
                            .ValueMember = "NRO_MOVCAIXA"
                            NroMovComboBox.SelectedIndex = -1
                        End With
                    End If

                    OperacaoComboBox.SelectedText = String.Empty

                    NroMovComboBox.Select()

                ' The number box is disabled; the operation combo keeps the enabled state the
                ' previous tipo left.
                Case FormAcerto.SelTipo.Todos

                    NroMovComboBox.DataSource = Nothing
                    NroMovComboBox.Enabled = False

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TipoComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one grid row per DataTable row, passing values by position in Colunas order, so each
    ''' source table must expose every column named here. COD_MEIO_PAGAMENTO and COD_BANCO go into
    ''' the hidden *_ANT columns, the baseline F12 compares against, and descriptions are uppercased
    ''' to match the uppercased combo lists built in Desenhar.
    ''' </summary>
    Private Sub AlimentaGrid(ByVal dtCaixa As DataTable)

        Try

            If dtCaixa.Rows.Count > 0 Then
                For lp As Integer = 0 To dtCaixa.Rows.Count - 1
                    With dtCaixa.Rows(lp)
                        ' CDate followed by DToST turns the stored date/time into the text that F3
                        ' sorts on and the updates send back as @DTAHRAVENDA.
                        MovimentacaoDataGridView.Rows.Add(.Item("DSC_TIPO").ToString,
                                                            .Item("NRO_MOVCAIXA").ToString,
                                                            .Item("VLR_MOVCAIXA"),
                                                            .Item("COD_MEIO_PAGAMENTO").ToString,
                                                            .Item("DSC_MEIO_PAGTO").ToString().ToUpper,
                                                            .Item("DSC_OPERACAO").ToString,
                                                            .Item("TIPO_MOVCAIXA").ToString,
                                                            .Item("DSC_MOVCAIXA").ToString,
                                                            _oData.DToST(CDate(.Item("DTA_HRA_VENDA")), False),
                                                            .Item("IDE_SEQFIS").ToString,
                                                            .Item("COD_BANCO").ToString,
                                                            .Item("DSC_BANCO").ToString.ToUpper)
                    End With

                Next

            End If

        Catch ex As ArgumentException
            ' DataRow.Item with an unknown column name raises ArgumentException; rows added before
            ' the failure stay in the grid.
            MessageBox.Show(ex.Message)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the twelve grid columns only once, two of them combo columns whose lists come from
    ''' the database, each list starting with a blank entry. The order in which columns are added
    ''' defines the Colunas indices that AlimentaGrid, F12 and the edit handlers rely on.
    ''' </summary>
    Private Sub Desenhar()

        Dim objdgvDescEsp As New DataGridViewComboBoxColumn
        Dim objdgvDesCat As New DataGridViewComboBoxColumn
        Dim list As New List(Of String)
        Dim cmbEspecie As New ComboBox
        Dim dtPgt As New DataTable()
        Dim sMeios As String = String.Empty

        Try
            If MovimentacaoDataGridView.ColumnCount = 0 Then

                ' Quoted list of the five SelMeioPgt names (Dinheiro, Cheque, Cartão, Outros,
                ' piX), uppercased before it goes to SelectMeioPgt to build the espécie query.
                sMeios = "'" & FormAcerto.SelMeioPgt.Dinheiro.ToString() & "','" & FormAcerto.SelMeioPgt.Cheque.ToString() & "','" & FormAcerto.SelMeioPgt.Cartão.ToString() & "','" & FormAcerto.SelMeioPgt.Outros.ToString() & "','" & FormAcerto.SelMeioPgt.piX.ToString() & "'"
                _oComando.CommandText = ComandoClass.SelectMeioPgt(sMeios.ToUpper)

                If _oAdo.GenericReadSql(dtPgt, _oComando, "TB_MEIOS_PAGTO", Nothing, True) Then
                    If dtPgt.Rows.Count > 0 Then
                        ' If the query fails or returns no rows, nothing is added, not even the
                        ' blank entry.
                        cmbEspecie.Items.Add("")
                        For lp As Integer = 0 To dtPgt.Rows.Count - 1
                            cmbEspecie.Items.Add(dtPgt.Rows(lp).Item("DSC_MEIO_PAGTO"))
                        Next
                    End If
                End If

                ' Items are copied, uppercased, into a List(Of String) because the combo column is
                ' bound to that list.
                list = New List(Of String)()
                For lp As Integer = 0 To cmbEspecie.Items.Count - 1
                    list.Add(cmbEspecie.Items.Item(lp).ToString.ToUpper)
                Next

                objdgvDescEsp.Name = "DSC_MEIO_PAGTO"
                objdgvDescEsp.HeaderText = "Espécie"
                objdgvDescEsp.Width = 80
                objdgvDescEsp.CellTemplate = New DataGridViewComboBoxCell()
                ' DisplayStyle Nothing draws the cell without a drop-down button until it is
                ' edited.
                objdgvDescEsp.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                objdgvDescEsp.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                objdgvDescEsp.DefaultCellStyle().Alignment = DataGridViewContentAlignment.BottomLeft
                objdgvDescEsp.DataSource = list

                dtPgt = New DataTable()
                ' _dtAdm is replaced, not merged, and outlives this method so StringCaixaVenda can
                ' map DSC_CARTAO to COD_BANCO.
                _dtAdm = New DataTable()
                cmbEspecie = New ComboBox()


                ' Called with an empty argument here, while PegaBandeiraCartao passes a single
                ' quoted description.
                _oComando.CommandText = ComandoClass.SelectDscCartao(String.Empty)
                If _oAdo.GenericReadSql(_dtAdm, _oComando, "TB_BANCO", Nothing, True) Then
                    If _dtAdm.Rows.Count > 0 Then
                        dtPgt = _dtAdm
                        cmbEspecie.Items.Add("")
                        For lp As Integer = 0 To dtPgt.Rows.Count - 1
                            ' Only the first description is taken, and only when _sCartao had no
                            ' value before; later rows never override it.
                            If _sCartao = String.Empty Then _sCartao = dtPgt.Rows(lp).Item("DSC_CARTAO")
                            cmbEspecie.Items.Add(dtPgt.Rows(lp).Item("DSC_CARTAO"))
                        Next

                    End If
                End If

                list = New List(Of String)()
                For lp As Integer = 0 To cmbEspecie.Items.Count - 1
                    list.Add(cmbEspecie.Items.Item(lp).ToString.ToUpper)
                Next

                objdgvDesCat.Name = "DSC_CARTAO"
                objdgvDesCat.HeaderText = "Administradora"
                objdgvDesCat.Width = 110
                objdgvDesCat.CellTemplate = New DataGridViewComboBoxCell()
                objdgvDesCat.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                objdgvDesCat.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                objdgvDesCat.DefaultCellStyle().Alignment = DataGridViewContentAlignment.BottomLeft
                objdgvDesCat.DataSource = list

                ' The add order fixes each index: 0 DSC_TIPO, 3 the hidden payment code, 4 the
                ' espécie combo, 8 the date text, 10 the hidden bank code, 11 the administrator
                ' combo, matching Colunas.
                With MovimentacaoDataGridView
                    .Columns.Add("DSC_TIPO", "Tipo")
                    .Columns("DSC_TIPO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("DSC_TIPO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("DSC_TIPO").Visible = True
                    .Columns("DSC_TIPO").Width = 80

                    .Columns.Add("NRO_MOVCAIXA", "Venda\Título\Plano Conta")
                    .Columns("NRO_MOVCAIXA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("NRO_MOVCAIXA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("NRO_MOVCAIXA").Visible = True
                    .Columns("NRO_MOVCAIXA").Width = 200

                    .Columns.Add("VLR_MOVCAIXA", "Valor")
                    .Columns("VLR_MOVCAIXA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VLR_MOVCAIXA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VLR_MOVCAIXA").Visible = True
                    .Columns("VLR_MOVCAIXA").Width = 70

                    ' Hidden original payment code; F12 compares the looked-up code against it and
                    ' replaces it after a successful save.
                    .Columns.Add("COD_MEIO_PAGTO_ANT", "COD_MEIO_PAGTO")
                    .Columns("COD_MEIO_PAGTO_ANT").Visible = False

                    .Columns.Add(objdgvDescEsp)

                    .Columns.Add("DSC_OPERACAO", "Operação")
                    .Columns("DSC_OPERACAO").Visible = True
                    .Columns("DSC_OPERACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("DSC_OPERACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("DSC_OPERACAO").Width = 70


                    .Columns.Add("TIPO_MOVCAIXA", "TIPO_MOVCAIXA")
                    .Columns("TIPO_MOVCAIXA").Visible = False

                    .Columns.Add("DSC_MOVCAIXA", "DSC_MOVCAIXA")
                    .Columns("DSC_MOVCAIXA").Visible = False

                    ' Hidden date text used as the sort key (index 8) and as the date parameter in
                    ' both updates.
                    .Columns.Add("DTA_HRA_VENDA", "DTA_HRA_VENDA")
                    .Columns("DTA_HRA_VENDA").Visible = False

                    .Columns.Add("IDE_SEQFIS", "IDE_SEQFIS")
                    .Columns("IDE_SEQFIS").Visible = False

                    ' Hidden original bank code; when it is empty F12 skips the administrator
                    ' check for that row.
                    .Columns.Add("COD_BANCO_ANT", "COD_BANCO_ANT")
                    .Columns("COD_BANCO_ANT").Visible = False

                    .Columns.Add(objdgvDesCat)

                End With

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Connects, fills the three filter combos in the order their Sel* enums expect, then loads the
    ''' first view. If the local connection fails the form closes before any combo is filled.
    ''' </summary>
    Private Sub FormAcerto_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            _bAlterado = False

            If Not FuncoesClass.ConectarLocal(_oComando) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Sair()
                Exit Sub
            End If

            With TipoComboBox.Items
                .Add("Quitação")
                .Add("Sangria")
                .Add("Venda")
                .Add("Todos")
                TipoComboBox.SelectedIndex = FormAcerto.SelTipo.Todos
            End With

            With EspecieComboBox.Items
                .Add("Todos")
                .Add("Dinheiro")
                .Add("Cheque")
                .Add("Cartão")
                .Add("Outros")
                .Add("Pix")
                EspecieComboBox.SelectedIndex = FormAcerto.SelMeioPgt.Todos
            End With

            With OperacaoComboBox.Items
                .Add("Todas")
                .Add("Entrada")
                .Add("Saída")

                OperacaoComboBox.SelectedIndex = FormAcerto.SelOperacao.Todas
            End With

            ' Stays disabled until Quitação or Venda is chosen.
            NroMovComboBox.Enabled = False

            Primeiro()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcerto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Grid column indices, valid only while Desenhar adds columns in this order and AlimentaGrid
    ''' passes its values in the same order.
    ''' </summary>
    Public Enum Colunas
        DSC_TIPO = 0
        NRO_MOVCAIXA = 1
        VLR_MOVCAIXA = 2
        COD_MEIO_PAGTO_ANT = 3
        DSC_MEIO_PAGTO = 4
        DSC_OPERACAO = 5
        TIPO_MOVCAIXA = 6
        DSC_MOVCAIXA = 7
        DTA_HRA_VENDA = 8
        IDE_SEQFIS = 9
        COD_BANCO_ANT = 10
        DSC_CARTAO = 11
    End Enum
    ''' <summary>
    ''' Allows editing only in the espécie column, and in the administrator column when that cell
    ''' already holds a value; every other edit is cancelled. The first permitted edit marks the
    ''' form as changed even if the value ends up the same.
    ''' </summary>
    Private Sub MovimentacaoDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles MovimentacaoDataGridView.CellBeginEdit

        Dim iRow As Integer = -1

        Try

            iRow = e.RowIndex
            ' Under late-bound comparison a Nothing cell value equals String.Empty, so such
            ' administrator cells are locked too.
            If e.ColumnIndex = FormAcerto.Colunas.DSC_MEIO_PAGTO OrElse (e.ColumnIndex = FormAcerto.Colunas.DSC_CARTAO AndAlso MovimentacaoDataGridView.Rows(iRow).Cells(e.ColumnIndex).Value <> String.Empty) Then
                If Not _bAlterado Then _bAlterado = True

            Else
                e.Cancel = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Resolves an administrator description to its COD_BANCO: the text is uppercased, its single
    ''' quotes doubled and the whole wrapped in quotes, e.g. A'B becomes 'A''B', and only the first
    ''' matching row is used. It returns empty when nothing matches or on error, which F12 treats as
    ''' leaving the row unchanged. It overwrites _oComando.CommandText and does not touch its
    ''' Parameters.
    ''' </summary>
    Private Function PegaBandeiraCartao(ByVal sDscCartao As String) As String

        Dim dtBandeira As New DataTable

        Try
            PegaBandeiraCartao = String.Empty
            _oComando.CommandText = ComandoClass.SelectDscCartao("'" + Replace(sDscCartao.ToUpper, "'", "''") + "'")

            If _oAdo.GenericReadSql(dtBandeira, _oComando, "TB_BANCO", Nothing, True) Then

                If dtBandeira.Rows.Count > 0 Then
                    PegaBandeiraCartao = dtBandeira.Rows(0).Item("COD_BANCO").ToString().Trim()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaBandeiraCartao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PegaBandeiraCartao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Same lookup for payment methods: it returns the first row's COD_MEIO_PAGAMENTO, trimmed, or
    ''' empty when nothing matches or the query fails.
    ''' </summary>
    Private Function PegaMeioPgt(ByVal sDscPgt As String) As String

        Dim dt As New DataTable

        Try
            PegaMeioPgt = String.Empty
            _oComando.CommandText = ComandoClass.SelectMeioPgt("'" + Replace(sDscPgt.ToUpper, "'", "''") + "'")
            If _oAdo.GenericReadSql(dt, _oComando, "TB_MEIOS_PAGTO", Nothing, True) Then
                If dt.Rows.Count > 0 Then
                    PegaMeioPgt = dt.Rows(0).Item("COD_MEIO_PAGTO").ToString().Trim()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaMeioPgt", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PegaMeioPgt = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Fetches the number for a new title of kind sFlgTitulo ("A" alongside the CA title, "H"
    ''' alongside the CH title in StringCaixaVenda). A separate GenericCommand on _oComando's
    ''' connection is used, so the shared command is left untouched while UpdateMeioPgt builds its
    ''' batch. With no row returned it falls back to "0000000001".
    ''' </summary>
    Private Function PegaTitulo(ByVal sFlgTitulo As String, ByVal sCodRel As String) As String

        Dim oComando As New GenericCommand
        Dim dt As New DataTable()

        Try

            oComando.Connection = _oComando.Connection
            oComando.CommandText = StringConexao.PegaTitulo(sCodLoja, sFlgTitulo, sCodRel)
            If _oAdo.GenericReadSql(dt, oComando, "TITULO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                Return dt.Rows(0).Item("NRO_TITULO").ToString()
            Else
                Return "0000000001"
            End If

        Catch ex As Exception
            ' Rethrown rather than shown; StringCaixaVenda passes it on and UpdateMeioPgt's
            ' handler reports it.
            Throw New Exception("Erro PegaTitulo" & vbNewLine & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Initial load: all cash movements and sales for the cashier and date, with the grid built,
    ''' filled and sorted as in F3. When no row exists at all the user is told and the form closes.
    ''' </summary>
    Private Sub Primeiro()

        Dim dtMovimentacao As DataTable = New DataTable()
        Dim dtVenda As DataTable = New DataTable()

        Try

            _oComando.CommandText = ComandoClass.MovCaixa(_sCaixa, sCodLoja, _sData, String.Empty, String.Empty, False, String.Empty)

            _oAdo.GenericReadSql(dtMovimentacao, _oComando, "TB_CAIXA", Nothing, True)

            _oComando.CommandText = ComandoClass.Vendas(_sCaixa, sCodLoja, _sData, String.Empty, False, String.Empty, String.Empty)

            _oAdo.GenericReadSql(dtVenda, _oComando, "TB_VENDA", Nothing, True)

            ''Desenhando DataGridView
            Desenhar()

            'Alimentando Grid
            AlimentaGrid(dtMovimentacao)
            AlimentaGrid(dtVenda)

            If MovimentacaoDataGridView.Rows.Count > 0 Then
                MovimentacaoDataGridView.Sort(MovimentacaoDataGridView.Columns(8), System.ComponentModel.ListSortDirection.Ascending)
                MovimentacaoDataGridView.CurrentCell = MovimentacaoDataGridView.Rows(0).Cells(4)
                MovimentacaoDataGridView.Select()
            Else
                MessageBox.Show(Me, "Não Há Movimentação .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Primeiro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()

        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns SQL that moves a cash movement's value from the old payment bucket to the new one in
    ''' the cashier's totals. The old bucket gets the negated value and the new one the value,
    ''' within the ENTRADA or SAIDA fields chosen by sOperacao; e.g. an entry of 50 moved from
    ''' Dinheiro (1) to PIX (12) sets dVLR_DINHEIRO_ENTRADA = -50 and dVLR_PIX_ENTRADA = 50. Codes
    ''' other than these five change no bucket.
    ''' </summary>
    Private Function StringCaixaMov(sCodMeioAnt As String, _
                                    ByVal sCodMeioNovo As String, _
                                    ByVal dVlrPgt As Decimal, _
                                    ByVal sOperacao As String) As String

        Dim oEstrutura As New ClassEstrutura.TB_DADOS_CAIXA
        Dim sComando As String = New Char() {}

        Try

            StringCaixaMov = String.Empty

            ' The codes arrive as strings and Select Case compares them with the enum numerically,
            ' so "3" matches Cartao.
            If sOperacao = "E" Then

                Select Case sCodMeioAnt

                    ' Leaving Cartão or Cheque on an entry also appends a cancellation of the
                    ' matching title ("CA" or "CH"), with a note naming sUser and the current
                    ' time; the exit branch appends none.
                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_ENTRADA = Decimal.Negate(dVlrPgt)
                        sComando = sComando + ComandoClass.UpdateCancelaTitulo("Venda Alterada (F6-ACERTO) pelo Usuário " + sUser + " às " + _oData.DToCT(DateTime.Now()), "CA", String.Empty)
                    Case FormAcerto.MeioPagamento.Cheque

                        oEstrutura.dVLR_CHEQUE_ENTRADA = Decimal.Negate(dVlrPgt)
                        sComando = sComando + ComandoClass.UpdateCancelaTitulo("Venda Alterada (F6-ACERTO) pelo Usuário " + sUser + " às " + _oData.DToCT(DateTime.Now()), "CH", String.Empty)
                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_ENTRADA = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_ENTRADA = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_ENTRADA = Decimal.Negate(dVlrPgt)

                End Select

                ' If old and new codes were equal this assignment would overwrite the negation and
                ' leave +value; F12 calls this only when they differ.
                Select Case sCodMeioNovo
                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_ENTRADA = dVlrPgt
                    Case FormAcerto.MeioPagamento.Cheque
                        oEstrutura.dVLR_CHEQUE_ENTRADA = dVlrPgt
                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_ENTRADA = dVlrPgt
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_ENTRADA = dVlrPgt
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_ENTRADA = dVlrPgt
                End Select

            ElseIf sOperacao = "S" Then

                Select Case sCodMeioAnt
                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_SAIDA = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Cheque
                        oEstrutura.dVLR_CHEQUE_SAIDA = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_SAIDA = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_SAIDA = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_SAIDA = Decimal.Negate(dVlrPgt)
                End Select

                Select Case sCodMeioNovo
                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_SAIDA = dVlrPgt
                    Case FormAcerto.MeioPagamento.Cheque
                        oEstrutura.dVLR_CHEQUE_SAIDA = dVlrPgt
                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_SAIDA = dVlrPgt
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_SAIDA = dVlrPgt
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_SAIDA = dVlrPgt
                End Select
            End If

            oEstrutura.sCOD_LOJA = sCodLoja
            oEstrutura.sCOD_USUARIO_SISTEMA = _sCaixa

            ' Any cancellation statement comes before the totals update in the returned text.
            StringCaixaMov = StringCaixaMov + sComando
            StringCaixaMov = StringCaixaMov + ComandoClass.UpdateVlrCaixa(oEstrutura, sOperacao)

        Catch ex As Exception
            ' On error the message is shown and an empty string returned, so the caller's batch
            ' then holds only the UpdateMovCaixa text.
            MessageBox.Show(Me, ex.Message, "Erro StringCaixaMov", MessageBoxButtons.OK, MessageBoxIcon.Error)
            StringCaixaMov = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Sales counterpart of StringCaixaMov: it shifts the value between VENDAS buckets for an entry
    ''' (mode "V") or DEVOLUCAO buckets otherwise (mode "D"). On entries it cancels the old card or
    ''' cheque title and, when switching into Cartão or Cheque, inserts a new title for dVlrVda.
    ''' Example: an entry of 120 moved from Dinheiro to Cartão gives dVLR_DINHEIRO_VENDAS = -120,
    ''' dVLR_CARTAO_VENDAS = 120 and an "A" title of 120 carrying the chosen administrator's bank.
    ''' Errors are rethrown for UpdateMeioPgt to report.
    ''' </summary>
    Private Function StringCaixaVenda(ByVal sCodMeioAnt As String,
                                      ByVal sCodMeioNovo As String,
                                      ByVal dVlrPgt As Decimal,
                                      ByVal sOperacao As String,
                                      ByVal sVenda As String,
                                      ByVal sDtaVenda As String,
                                      ByVal dVlrVda As Decimal,
                                      ByVal sDscCartao As String) As String

        Dim oEstrutura As New ClassEstrutura.TB_DADOS_CAIXA
        Dim sComando As String = New Char() {}
        Dim sMeioPgto As String = New Char() {}
        Dim sNroTitulo As String = New Char() {}
        Dim sCodBanco As String = New Char() {}
        Dim oData As New Auxiliares.Data()

        Try

            StringCaixaVenda = String.Empty

            ' Any sOperacao other than "E" takes the return branch, not only "S".
            If sOperacao = "E" Then

                sMeioPgto = "V"

                Select Case sCodMeioAnt

                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_VENDAS = Decimal.Negate(dVlrPgt)
                        sComando = sComando + ComandoClass.UpdateCancelaTitulo("Venda Alterada (F6-ACERTO) pelo Usuário " + sUser + " às " + _oData.DToCT(DateTime.Now()), "CA", String.Empty)
                    Case FormAcerto.MeioPagamento.Cheque
                        oEstrutura.dVLR_CHEQUE_VENDAS = Decimal.Negate(dVlrPgt)
                        sComando = sComando + ComandoClass.UpdateCancelaTitulo("Venda Alterada (F6-ACERTO) pelo Usuário " + sUser + " às " + _oData.DToCT(DateTime.Now()), "CH", String.Empty)
                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_VENDAS = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_VENDAS = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_VENDAS = Decimal.Negate(dVlrPgt)
                End Select

                Select Case sCodMeioNovo
                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_VENDAS = dVlrPgt

                        ' The guard stops a row that was already on Cartão from getting a second
                        ' title.
                        If sCodMeioAnt <> FormAcerto.MeioPagamento.Cartao Then

                            ''Gera Novo Título De Cartão
                            sNroTitulo = PegaTitulo("A", String.Empty)
                            ' Finds the administrator's COD_BANCO in _dtAdm by description,
                            ' doubling quotes for DataTable.Select; with no match the title gets
                            ' an empty bank code.
                            Dim drCodBan = _dtAdm.Select("DSC_CARTAO = '" + Replace(sDscCartao, "'", "''") + "'")
                            If drCodBan.Length > 0 Then
                                sCodBanco = drCodBan(0)("COD_BANCO")
                            Else
                                sCodBanco = String.Empty
                            End If
                            ' Both date arguments take the company's DTA_FATURAMENTO, sVenda fills
                            ' two arguments, and the sale's date text goes in as sDtaVenda.
                            sComando += ComandoClass.InserirTitulo(sNroTitulo, "A", sCodLoja, oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), _sCaixa, dVlrVda, sCodBanco, "CA", sVenda, sDtaVenda, sVenda, sDscCartao)

                        End If

                    Case FormAcerto.MeioPagamento.Cheque

                        oEstrutura.dVLR_CHEQUE_VENDAS = dVlrPgt

                        If sCodMeioAnt <> FormAcerto.MeioPagamento.Cheque Then

                            ''Gera Novo Título De Cheque
                            sNroTitulo = PegaTitulo("H", String.Empty)
                            ' Cheque titles carry no bank code and no card description.
                            sComando += ComandoClass.InserirTitulo(sNroTitulo, "H", sCodLoja, oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), oData.DToS(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), _sCaixa, dVlrVda, String.Empty, "CH", sVenda, sDtaVenda, sVenda, String.Empty)

                        End If

                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_VENDAS = dVlrPgt
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_VENDAS = dVlrPgt
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_VENDAS = dVlrPgt
                End Select

            Else

                ''Devolução
                sMeioPgto = "D"
                ' Returns only shift DEVOLUCAO buckets; no title is cancelled or created.
                Select Case sCodMeioAnt
                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_DEVOLUCAO = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Cheque
                        oEstrutura.dVLR_CHEQUE_DEVOLUCAO = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_DEVOLUCAO = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_DEVOLUCAO = Decimal.Negate(dVlrPgt)
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_DEVOLUCAO = Decimal.Negate(dVlrPgt)

                End Select

                Select Case sCodMeioNovo
                    Case FormAcerto.MeioPagamento.Cartao
                        oEstrutura.dVLR_CARTAO_DEVOLUCAO = dVlrPgt
                    Case FormAcerto.MeioPagamento.Cheque
                        oEstrutura.dVLR_CHEQUE_DEVOLUCAO = dVlrPgt
                    Case FormAcerto.MeioPagamento.Dinheiro
                        oEstrutura.dVLR_DINHEIRO_DEVOLUCAO = dVlrPgt
                    Case FormAcerto.MeioPagamento.Outros
                        oEstrutura.dVLR_OUTROS_DEVOLUCAO = dVlrPgt
                    Case FormAcerto.MeioPagamento.PIX
                        oEstrutura.dVLR_PIX_DEVOLUCAO = dVlrPgt
                End Select
            End If

            oEstrutura.sCOD_LOJA = sCodLoja
            oEstrutura.sCOD_USUARIO_SISTEMA = _sCaixa

            ' Each part ends with vbNewLine so the statements stay separated once appended to the
            ' UpdatePagamento text.
            StringCaixaVenda = StringCaixaVenda + sComando + vbNewLine
            StringCaixaVenda = StringCaixaVenda + ComandoClass.UpdateVlrCaixa(oEstrutura, sMeioPgto) + vbNewLine

        Catch ex As Exception
            StringCaixaVenda = String.Empty
            ' The wrapper keeps the original message; UpdateMeioPgt's Catch shows it and returns
            ' False.
            Throw New Exception("Erro StringCaixa" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Writes a new administrator code for a Venda or Quitação row and logs a "K" occurrence
    ''' recording the old and new codes. Rows of other types are skipped but still return True, so
    ''' F12 continues. A False result stops F12's loop, while a failed occurrence log only shows a
    ''' warning.
    ''' </summary>
    Private Function UpdateCartao(sCodCartao As String, icount As Integer) As Boolean

        Dim oRow As DataGridViewRow = Nothing

        Try

            UpdateCartao = True

            oRow = MovimentacaoDataGridView.Rows(icount)

            ' DSC_TIPO is compared uppercased, so the text must equal QUITAÇÃO with its accents to
            ' qualify.
            If oRow.Cells(FormAcerto.Colunas.DSC_TIPO).Value.ToString().ToUpper() = "VENDA" OrElse (oRow.Cells(FormAcerto.Colunas.DSC_TIPO).Value.ToString().ToUpper() = "QUITAÇÃO") Then

                _oComando.CommandText = ComandoClass.UpdateCartao(oRow.Cells(FormAcerto.Colunas.IDE_SEQFIS).Value.trim)

                ' Cleared because _oComando may still carry parameters added by an earlier update.
                _oComando.Parameters.Clear()

                _oComando.Parameters.AddWithValue("@CODCARTAO", sCodCartao)
                _oComando.Parameters.AddWithValue("@DSCCARTAO", oRow.Cells(FormAcerto.Colunas.DSC_CARTAO).Value.trim())
                _oComando.Parameters.AddWithValue("@NROPAGAMENTO", oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim())
                _oComando.Parameters.AddWithValue("@DTAHRAMOVIMENTACAO", oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value.trim())
                ' The value goes in as the raw cell value, not as trimmed text.
                _oComando.Parameters.AddWithValue("@VLRPAGAMENTO", oRow.Cells(FormAcerto.Colunas.VLR_MOVCAIXA).Value)
                _oComando.Parameters.AddWithValue("@FLGSERVICO", "CA")

                _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)

                UpdateCartao = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                If Not UpdateCartao Then
                    MessageBox.Show(Me, "Não Foi Possível Atualizar Informação de Cartão (" & oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim & ").", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                Else

                    ' This call passes the movement number as Registra_Ocor's fifth argument,
                    ' where UpdateMeioPgt passes _sCaixa.
                    If Not Util.Registra_Ocor(oRow.Cells(FormAcerto.Colunas.DSC_TIPO).Value.ToString().ToUpper() & " " & oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim() & "( " & _oData.SToCT(oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value.trim()) & " ) Alterada Código do Adm-Cartão de " & oRow.Cells(FormAcerto.Colunas.COD_BANCO_ANT).Value.trim() & " Para " & sCodCartao & " (SEQ." & oRow.Cells(FormAcerto.Colunas.IDE_SEQFIS).Value.trim & ") . ", _oData.DToST(Util.PegaData, False), sCodLoja, "K", oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim(), _sUsuario, _oComando.Connection) Then
                        MessageBox.Show(Me, "Não Foi Possível Gravar Ocorrência.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If

            End If

            oRow = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro UpdateCartao", MessageBoxButtons.OK, MessageBoxIcon.Error)
            UpdateCartao = False
        End Try

    End Function

    ''' <summary>
    ''' Saves a new payment method for one grid row in a single batch: the row update plus the
    ''' totals adjustment from StringCaixaVenda for sales or StringCaixaMov for other rows, all
    ''' bound to one parameter set. An occurrence is logged after success; the return value reflects
    ''' only the batch execution.
    ''' </summary>
    Private Function UpdateMeioPgt(ByVal sCodMeio As String, ByVal iCount As Integer) As Boolean

        Dim oRow As DataGridViewRow = Nothing
        Dim sOcorrencia As String = String.Empty

        Try

            ' Starts False so an exception before execution reports failure.
            UpdateMeioPgt = False

            oRow = MovimentacaoDataGridView.Rows(iCount)

            ' Only rows typed VENDA take the sales route; Quitação and Sangria rows update the
            ' cash movement instead.
            If oRow.Cells(FormAcerto.Colunas.DSC_TIPO).Value.ToString().ToUpper() = "VENDA" Then

                _oComando.CommandText = ComandoClass.UpdatePagamento()

                ' ENTRADA maps to "E"; any other text, Saída included, maps to "S", which
                ' StringCaixaVenda treats as a return.
                If oRow.Cells(FormAcerto.Colunas.DSC_OPERACAO).Value.ToString.Trim.ToUpper() = "ENTRADA" Then
                    ' VLR_MOVCAIXA is passed both as the amount moved and as the sale value given
                    ' to a new title.
                    _oComando.CommandText = _oComando.CommandText + StringCaixaVenda(oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim(), sCodMeio, oRow.Cells(FormAcerto.Colunas.VLR_MOVCAIXA).Value, "E", oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value, oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value, oRow.Cells(FormAcerto.Colunas.VLR_MOVCAIXA).Value, oRow.Cells(FormAcerto.Colunas.DSC_CARTAO).Value)
                Else
                    _oComando.CommandText = _oComando.CommandText + StringCaixaVenda(oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim(), sCodMeio, oRow.Cells(FormAcerto.Colunas.VLR_MOVCAIXA).Value, "S", oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value, oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value, oRow.Cells(FormAcerto.Colunas.VLR_MOVCAIXA).Value, oRow.Cells(FormAcerto.Colunas.DSC_CARTAO).Value)
                End If

                ' The statement text is complete before the parameters are bound, and these
                ' parameters serve every statement in the batch.
                _oComando.Parameters.Clear()

                _oComando.Parameters.AddWithValue("@CODMEIOPAGAMENTO", sCodMeio)
                _oComando.Parameters.AddWithValue("@CODMEIOPAGAMENTOANT", oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim())
                _oComando.Parameters.AddWithValue("@NROVENDA", oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim())
                _oComando.Parameters.AddWithValue("@DTAHRAVENDA", oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value.trim())
                _oComando.Parameters.AddWithValue("@IDESEQFIS", oRow.Cells(FormAcerto.Colunas.IDE_SEQFIS).Value.trim())
                _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                UpdateMeioPgt = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                If Not UpdateMeioPgt Then

                    MessageBox.Show(Me, "Não Possível Atualizar Venda " & oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim() & ".", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                Else

                    sOcorrencia = "Venda " & oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim() & "( " & _oData.SToCT(oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value.trim) & " ) Alterada Forma de Pagamento de " & oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim() & " Para " & sCodMeio & " (SEQ." & oRow.Cells(FormAcerto.Colunas.IDE_SEQFIS).Value.trim & "). "

                End If
            Else

                _oComando.CommandText = ComandoClass.UpdateMovCaixa()

                ''ATUALIZA TB_CAIXA
                If oRow.Cells(FormAcerto.Colunas.DSC_OPERACAO).Value.ToString.Trim.ToUpper() = "ENTRADA" Then
                    _oComando.CommandText = _oComando.CommandText + StringCaixaMov(oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim(), sCodMeio, oRow.Cells(FormAcerto.Colunas.VLR_MOVCAIXA).Value, "E")
                Else
                    _oComando.CommandText = _oComando.CommandText + StringCaixaMov(oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim(), sCodMeio, oRow.Cells(FormAcerto.Colunas.VLR_MOVCAIXA).Value, "S")
                End If

                _oComando.Parameters.Clear()

                _oComando.Parameters.AddWithValue("@CODMEIOPAGAMENTO", sCodMeio)
                _oComando.Parameters.AddWithValue("@CODMEIOPAGAMENTOANT", oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim())
                _oComando.Parameters.AddWithValue("@NROPAGAMENTO", oRow.Cells(FormAcerto.Colunas.NRO_MOVCAIXA).Value.trim())
                _oComando.Parameters.AddWithValue("@DTAHRAVENDA", oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value.trim())
                _oComando.Parameters.AddWithValue("@TIPOMOVCAIXA", oRow.Cells(FormAcerto.Colunas.TIPO_MOVCAIXA).Value.trim())
                _oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)

                UpdateMeioPgt = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

                If Not UpdateMeioPgt Then

                    MessageBox.Show(Me, "Não Possível Atualizar Movimentação .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                Else
                    sOcorrencia = "Movimentação " & oRow.Cells(FormAcerto.Colunas.DSC_OPERACAO).Value.trim() & " - " & oRow.Cells(FormAcerto.Colunas.DSC_TIPO).Value.trim() & "( " & _oData.SToCT(oRow.Cells(FormAcerto.Colunas.DTA_HRA_VENDA).Value.trim()) & " ) " & " Alterada Forma de Pagamento de " & oRow.Cells(FormAcerto.Colunas.COD_MEIO_PAGTO_ANT).value.trim() & " Para " & sCodMeio & "."
                End If
            End If

            ' sOcorrencia is set only after a successful execution, so failed updates are never
            ' logged.
            If sOcorrencia <> String.Empty Then

                ' Logged as kind "K" with _sCaixa and _sUsuario on the shared connection; a
                ' failure here only warns and leaves the return value True.
                If Not Util.Registra_Ocor(sOcorrencia, _oData.DToST(Util.PegaData, False), sCodLoja, "K", _sCaixa, _sUsuario, _oComando.Connection) Then
                    MessageBox.Show(Me, "Não Possível Gravar Ocorrência.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If

            oRow = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro UpdateMeioPgt", MessageBoxButtons.OK, MessageBoxIcon.Error)
            UpdateMeioPgt = False
        End Try

    End Function

    ''' <summary>
    ''' Routes F3, F9 and F12 to the button handlers; the F9 and F12 handlers check their button's
    ''' Enabled state first, so a key pressed while they run is ignored.
    ''' </summary>
    Private Sub FormAcerto_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            Select Case e.KeyValue

                Case Keys.F3
                    F3Button_Click(sender, New EventArgs())
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs())
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs())

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcerto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Within a row, Left, Right, Tab and Enter toggle the current cell between the espécie and
    ''' administrator columns; marking the key handled stops the grid's normal move to another cell.
    ''' Keys in other columns behave as usual.
    ''' </summary>
    Private Sub MovimentacaoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles MovimentacaoDataGridView.KeyDown

        Dim iRow As Integer = New Integer()
        Dim iColuna As Integer = New Integer()

        Try

            If MovimentacaoDataGridView.Rows.Count > 0 Then

                iRow = MovimentacaoDataGridView.CurrentCell.RowIndex
                iColuna = MovimentacaoDataGridView.CurrentCell.ColumnIndex

                If iColuna = FormAcerto.Colunas.DSC_MEIO_PAGTO Then

                    Select Case e.KeyValue

                        Case Keys.Left, Keys.Right, Keys.Tab, Keys.Enter
                            MovimentacaoDataGridView.CurrentCell = MovimentacaoDataGridView.Rows(iRow).Cells(FormAcerto.Colunas.DSC_CARTAO)
                            e.Handled = True
                    End Select

                ElseIf iColuna = FormAcerto.Colunas.DSC_CARTAO Then

                    Select Case e.KeyValue
                        Case Keys.Left, Keys.Right, Keys.Tab, Keys.Enter
                            MovimentacaoDataGridView.CurrentCell = MovimentacaoDataGridView.Rows(iRow).Cells(FormAcerto.Colunas.DSC_MEIO_PAGTO)
                            e.Handled = True
                    End Select

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MovimentacaoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' After leaving the number box: for Venda the text goes through PadL with length 7 and fill
    ''' '0', Quitação keeps it as typed, and any other tipo clears it.
    ''' </summary>
    Private Sub NroMovComboBox_Validated(sender As Object, e As EventArgs) Handles NroMovComboBox.Validated

        Try

            If NroMovComboBox.Text.Trim <> String.Empty Then

                If TipoComboBox.SelectedIndex = FormAcerto.SelTipo.Venda Then
                    NroMovComboBox.Text = Auxiliares.Publicas.objSTR.PadL(NroMovComboBox.Text, 7, "0"c)
                ElseIf TipoComboBox.SelectedIndex <> FormAcerto.SelTipo.Quitacao Then
                    NroMovComboBox.Text = String.Empty
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NroMovComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub


    ''' <summary>
    ''' When the espécie becomes CARTÃO the administrator cell gets the default _sCartao; any other
    ''' espécie blanks it, which then makes CellBeginEdit refuse edits of that cell. The match is on
    ''' the exact uppercase text, and exceptions are swallowed.
    ''' </summary>
    Private Sub MovimentacaoDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles MovimentacaoDataGridView.CellValueChanged

        Try

            If e.ColumnIndex = FormAcerto.Colunas.DSC_MEIO_PAGTO Then
                If MovimentacaoDataGridView.Rows(e.RowIndex).Cells(FormAcerto.Colunas.DSC_MEIO_PAGTO).Value = "CARTÃO" Then
                    MovimentacaoDataGridView.Rows(e.RowIndex).Cells(FormAcerto.Colunas.DSC_CARTAO).Value = _sCartao
                Else
                    MovimentacaoDataGridView.Rows(e.RowIndex).Cells(FormAcerto.Colunas.DSC_CARTAO).Value = String.Empty
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Positions of the OperacaoComboBox items as Load adds them.
    ''' </summary>
    Enum SelOperacao
        Todas = 0
        Entrada = 1
        Saida = 2
    End Enum
    Enum SelTipo
        Quitacao = 0
        Sangria = 1
        Venda = 2
        Todos = 3
    End Enum
    ''' <summary>
    ''' Payment-method codes compared with COD_MEIO_PAGTO_ANT and with the looked-up codes; the code
    ''' in this form uses only Dinheiro, Cheque, Cartao, Outros and PIX.
    ''' </summary>
    Enum MeioPagamento
        Dinheiro = 1
        Cheque = 2
        Cartao = 3
        Prazo = 4
        Outros = 5
        TEF = 6
        ChequeConsulta = 7
        Normal = 8
        ContaCorrente = 9
        Convenio = 10
        Crediario = 11
        PIX = 12
    End Enum
End Class
