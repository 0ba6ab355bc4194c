' Holds UI helpers for this form: locking the operation radio buttons from a one-letter code,
' checking the tax ID against the invoice row, building the product grid, and sending a window
' message down the control tree. Checked and CNPJ work on the form's radio buttons and text boxes,
' and CNPJ can reset those boxes from the shared _drNota row. Desenhar uses the shared _oFontMin
' for every column and FillCombo for the TRIBUTADO choices. Three of the four methods catch every
' exception and show it in a message box whose caption names the method.
Imports Auxiliares
Imports Almevik

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the radio buttons from an operation code so the user can only change what the code
    ''' allows. Only "R", "V" and "T" are handled; any other value, including an empty string or
    ''' another case, falls through the Select and changes nothing.
    ''' </summary>
    Private Sub Checked(ByVal sAux As String)
        Try
            ' The match is case-sensitive, so "r" does nothing.
            Select Case sAux
                   'COMPRA        
                Case "R"    'ENTRADA RECUPERACAO

                    ' For "R" the three operation buttons are locked while the two direction
                    ' buttons stay enabled, so the user can still switch between
                    ' EntradaRadioButton and SaidaContaRadioButton.
                    Me.EntradaRadioButton.Enabled = True
                    Me.SaidaContaRadioButton.Enabled = True
                    Me.CompraRadioButton.Enabled = False
                    Me.TransfenciaRadioButton.Enabled = False
                    Me.VendaRadioButton.Enabled = False
                    ' Checked is set after Enabled. A disabled RadioButton can still be checked
                    ' from code, so the locked choice is shown selected.
                    Me.CompraRadioButton.Checked = True
                    Me.EntradaRadioButton.Checked = True

                    'VENDA = SAIDA
                Case "V"

                    ' "V" keeps the same enabled state as "R", so only the preset choice differs:
                    ' VendaRadioButton with SaidaContaRadioButton.
                    Me.EntradaRadioButton.Enabled = True
                    Me.SaidaContaRadioButton.Enabled = True
                    Me.CompraRadioButton.Enabled = False
                    Me.TransfenciaRadioButton.Enabled = False
                    Me.VendaRadioButton.Enabled = False
                    Me.VendaRadioButton.Checked = True
                    Me.SaidaContaRadioButton.Checked = True

                    'TRANSFENCIA =SAIDA 
                Case "T"

                    ' "T" is the only code that disables all five buttons, so nothing can be
                    ' changed after the preset below.
                    Me.EntradaRadioButton.Enabled = False
                    Me.SaidaContaRadioButton.Enabled = False
                    Me.CompraRadioButton.Enabled = False
                    Me.TransfenciaRadioButton.Enabled = False
                    Me.VendaRadioButton.Enabled = False
                    ' With every button disabled, this pair (TransfenciaRadioButton and
                    ' SaidaContaRadioButton) is the fixed selection.
                    Me.TransfenciaRadioButton.Checked = True
                    Me.SaidaContaRadioButton.Checked = True

            End Select

        Catch ex As Exception
            ' The caption names InativaChecked, not the method name, so look for that text when
            ' tracing this dialog.
            MessageBox.Show(Me, ex.Message, "Erro InativaChecked", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try


    End Sub

    ''' <summary>
    ''' Checks the CPF/CNPJ typed in TaxIdBox and, when it is invalid, lets the user keep it or undo
    ''' it. Answering Yes keeps the invalid value unchanged. Answering No either restores the
    ''' invoice's values or returns focus for retyping.
    ''' </summary>
    Private Sub CNPJ()
        Dim dtTmp As New DataTable()
        Dim SiglaAntiga As New String(String.Empty)
        Dim SiglaNova As New String(String.Empty)

        Try

            ' objAUX.ValidCGCPF receives the raw text as typed. A valid number skips everything,
            ' so no dialog appears.
            If objAUX.ValidCGCPF(Me.TaxIdBox.Text) = False Then

                ' MessageBoxDefaultButton.Button2 makes No the default, so pressing Enter rejects
                ' the invalid number.
                If MessageBox.Show("CPF/CNPJ Inválido! Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    ' RelacionadoTextBox being disabled is the test that decides the branch. When
                    ' it is disabled, the party cannot be re-entered by hand, so all three boxes
                    ' are put back from the loaded invoice row instead of being left for editing.
                    If Me.RelacionadoTextBox.Enabled = False Then
                        ' Reads columns NRO_CNPJ, DESCRICAO and INSCRICAO_ESTADUAL from _drNota by
                        ' name. If _drNota is Nothing or a column is missing, the exception goes
                        ' to the Catch below and the boxes may be only partly restored.
                        Me.TaxIdBox.Text = _drNota("NRO_CNPJ").ToString
                        Me.RelacionadoTextBox.Text = _drNota("DESCRICAO").ToString
                        Me.InscricaoTextBox.Text = _drNota("INSCRICAO_ESTADUAL").ToString
                    Else
                        ' Select followed by SelectAll puts focus back in TaxIdBox with the whole
                        ' text highlighted, so the next keystroke replaces the bad number.
                        Me.TaxIdBox.Select()
                        Me.TaxIdBox.SelectAll()
                    End If
                End If


            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CNPJ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds ProdutoNotaDataGridView from nothing with 29 columns in a fixed order: CODIGO,
    ''' DESCRICAO, RECEBIDO, DESCONTO, UNITARIO, LIQUIDO, ORDEM, TRIBUTADO, TRIBUTACAO, ICMS,
    ''' SUBSTITUICAO, EMBALAGEM, UNIDADE, SITUACAO, CFOP, VALOR, IPI, PIPI, ESTOQUE, PMU, VENDA,
    ''' MVAI, MVAE, PSICO, COMPRA, IDENOTA, CODCLASSIFICACAO, PERREDUCAO, ALTERNATIVO. Any access to
    ''' cells by index depends on this order.
    ''' </summary>
    Private Sub Desenhar()
        Dim oColReceb As New DataGridViewTextBoxColumn
        Dim oColUnit As New DataGridViewTextBoxColumn
        Dim oColliq As New DataGridViewTextBoxColumn
        Dim oColDesconto As New DataGridViewTextBoxColumn
        Dim oColSubsti As New DataGridViewTextBoxColumn()
        Dim oColCompra As New DataGridViewTextBoxColumn()
        Dim oColTributado As New DataGridViewComboBoxColumn
        Dim oReducao As New DataGridViewTextBoxColumn

        Dim oLista As New List(Of String)
        Dim oComboTirib As New ComboBox


        Try
            ' Clearing columns and rows first makes the method repeatable. Calling it again throws
            ' away every row already in the grid, not only the layout.
            ProdutoNotaDataGridView.Columns.Clear()
            ProdutoNotaDataGridView.Rows.Clear()

            oColDesconto.Width = 80
            oColDesconto.HeaderText = "DESC%"
            oColDesconto.Name = "DESCONTO"
            oColDesconto.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColDesconto.DefaultCellStyle.Font = _oFontMin
            ' Setting ValueType to Decimal makes the grid parse typed text as Decimal. Text that
            ' cannot be parsed raises the grid's DataError instead of being stored as a string.
            oColDesconto.ValueType = GetType(Decimal)

            oColReceb.Name = "RECEBIDO"
            oColReceb.HeaderText = "RECEBIDO"
            oColReceb.Width = 73
            oColReceb.DefaultCellStyle.Font = _oFontMin
            oColReceb.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColReceb.ValueType = GetType(Decimal)

            oColUnit.Name = "UNITARIO"
            oColUnit.HeaderText = "UNITÁRIO"
            oColUnit.Width = 73
            oColUnit.DefaultCellStyle.Font = _oFontMin
            oColUnit.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColUnit.ValueType = GetType(Decimal)


            oColliq.Name = "LIQUIDO"
            oColliq.HeaderText = "LÍQUIDO"
            oColliq.Width = 73
            oColliq.DefaultCellStyle.Font = _oFontMin
            oColliq.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColliq.ValueType = GetType(Decimal)

            oColSubsti.Name = "SUBSTITUICAO"
            oColSubsti.HeaderText = "SUBSTITUIÇÃO"
            oColSubsti.Width = 90
            oColSubsti.DefaultCellStyle.Font = _oFontMin
            oColSubsti.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColSubsti.ValueType = GetType(Decimal)
            oColSubsti.Visible = True

            ' COMBO LISTA TRIBUTADO 
            Call FillCombo(oComboTirib, "TRIBUTACAO", False, "", Nothing)
            ' An empty first entry lets a TRIBUTADO cell hold a blank value. A combo cell whose
            ' value is not in its list triggers DataError, so unset rows need this entry.
            oLista.Add("")
            ' Items are copied in upper case, for example "abc" becomes "ABC". Any value later put
            ' in a TRIBUTADO cell must match that upper-case text exactly.
            For x As Integer = 0 To oComboTirib.Items.Count - 1
                oLista.Add(oComboTirib.Items(x).ToString.ToUpper)
            Next

            oColTributado.Name = "TRIBUTADO"
            oColTributado.HeaderText = "TRIBUTADO"
            oColTributado.Width = 100
            oColTributado.DefaultCellStyle.Font = _oFontMin
            oColTributado.CellTemplate = New DataGridViewComboBoxCell
            ' With DisplayStyle Nothing the cell is drawn like plain text, with no drop-down
            ' button, until it is edited.
            oColTributado.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            oColTributado.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' populo com os dados;
            oColTributado.DataSource = oLista


            oColCompra.Name = "COMPRA"
            oColCompra.HeaderText = "COMPRA"
            oColCompra.Width = 73
            oColCompra.DefaultCellStyle.Font = _oFontMin
            oColCompra.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColCompra.ValueType = GetType(Decimal)
            ' COMPRA is created as hidden and is added near the end of the grid, after PSICO.
            oColCompra.Visible = False

            oReducao.Name = "PERREDUCAO"
            oReducao.HeaderText = "REDUÇÃO %"
            oReducao.Width = 90
            oReducao.DefaultCellStyle.Font = _oFontMin
            oReducao.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oReducao.ValueType = GetType(Decimal)
            oReducao.Visible = True

            ' Columns added by name and header get the default text cell type. Their settings are
            ' reached afterwards through the name given here.
            ProdutoNotaDataGridView.Columns.Add("CODIGO", "CÓDIGO")
            ProdutoNotaDataGridView.Columns("CODIGO").Width = 75
            ProdutoNotaDataGridView.Columns("CODIGO").AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            ProdutoNotaDataGridView.Columns("CODIGO").DefaultCellStyle.Font = _oFontMin
            ' This line sets the font of every column header in the grid, not only CODIGO, because
            ' it goes through the column's DataGridView.
            ProdutoNotaDataGridView.Columns("CODIGO").DataGridView.ColumnHeadersDefaultCellStyle.Font = _oFontMin

            ProdutoNotaDataGridView.Columns.Add("DESCRICAO", "DESCRIÇÃO")
            ProdutoNotaDataGridView.Columns("DESCRICAO").Width = 185
            ProdutoNotaDataGridView.Columns("DESCRICAO").DefaultCellStyle.Font = _oFontMin

            ' The prebuilt columns are added in this order so that RECEBIDO, DESCONTO, UNITARIO
            ' and LIQUIDO sit right after DESCRICAO.
            ProdutoNotaDataGridView.Columns.Add(oColReceb)
            ProdutoNotaDataGridView.Columns.Add(oColDesconto)
            ProdutoNotaDataGridView.Columns.Add(oColUnit)
            ProdutoNotaDataGridView.Columns.Add(oColliq)
            ProdutoNotaDataGridView.Columns.Add("ORDEM", "SEQ.")
            ProdutoNotaDataGridView.Columns("ORDEM").Width = 30
            ProdutoNotaDataGridView.Columns("ORDEM").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("ORDEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("ORDEM").ValueType = GetType(Integer)

            ' TRIBUTADO (a text choice from the combo list) comes right before TRIBUTACAO, which
            ' is typed as Decimal and shown with the header TRIB.
            ProdutoNotaDataGridView.Columns.Add(oColTributado)
            ProdutoNotaDataGridView.Columns.Add("TRIBUTACAO", "TRIB.")
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").Width = 60
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").ValueType = GetType(Decimal)
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").Visible = True

            ProdutoNotaDataGridView.Columns.Add("ICMS", "ICMS")
            ProdutoNotaDataGridView.Columns("ICMS").Width = 70
            ProdutoNotaDataGridView.Columns("ICMS").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("ICMS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("ICMS").Visible = True
            ProdutoNotaDataGridView.Columns("ICMS").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add(oColSubsti)
            ProdutoNotaDataGridView.Columns.Add("EMBALAGEM", "EMBALAGEM")
            ProdutoNotaDataGridView.Columns("EMBALAGEM").Width = 100
            ProdutoNotaDataGridView.Columns("EMBALAGEM").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' EMBALAGEM and most of the columns after it are created hidden, so they hold values
            ' without being shown. SITUACAO, CFOP, IPI, PERREDUCAO and ALTERNATIVO stay visible.
            ProdutoNotaDataGridView.Columns("EMBALAGEM").Visible = False
            ProdutoNotaDataGridView.Columns("EMBALAGEM").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("UNIDADE", "UNIDADE")
            ProdutoNotaDataGridView.Columns("UNIDADE").Width = 40
            ProdutoNotaDataGridView.Columns("UNIDADE").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("UNIDADE").Visible = False

            ProdutoNotaDataGridView.Columns.Add("SITUACAO", "CST")
            ProdutoNotaDataGridView.Columns("SITUACAO").Width = 40
            ProdutoNotaDataGridView.Columns("SITUACAO").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("SITUACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("SITUACAO").Visible = True

            ProdutoNotaDataGridView.Columns.Add("CFOP", "CFOP")
            ProdutoNotaDataGridView.Columns("CFOP").Width = 40
            ProdutoNotaDataGridView.Columns("CFOP").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("CFOP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("CFOP").Visible = True

            ProdutoNotaDataGridView.Columns.Add("VALOR", "VALOR")
            ProdutoNotaDataGridView.Columns("VALOR").Width = 100
            ProdutoNotaDataGridView.Columns("VALOR").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("VALOR").Visible = False
            ProdutoNotaDataGridView.Columns("VALOR").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("IPI", "IPI")
            ProdutoNotaDataGridView.Columns("IPI").Width = 70
            ProdutoNotaDataGridView.Columns("IPI").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("IPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("IPI").Visible = True
            ProdutoNotaDataGridView.Columns("IPI").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("PIPI", "PIPI")
            ProdutoNotaDataGridView.Columns("PIPI").Width = 40
            ProdutoNotaDataGridView.Columns("PIPI").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("PIPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("PIPI").Visible = False
            ProdutoNotaDataGridView.Columns("PIPI").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("ESTOQUE", "ESTOQUE")
            ProdutoNotaDataGridView.Columns("ESTOQUE").Width = 100
            ProdutoNotaDataGridView.Columns("ESTOQUE").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("ESTOQUE").Visible = False
            ProdutoNotaDataGridView.Columns("ESTOQUE").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("PMU", "PMU")
            ProdutoNotaDataGridView.Columns("PMU").Width = 100
            ProdutoNotaDataGridView.Columns("PMU").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("PMU").Visible = False
            ProdutoNotaDataGridView.Columns("PMU").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("VENDA", "VENDA")
            ProdutoNotaDataGridView.Columns("VENDA").Width = 100
            ProdutoNotaDataGridView.Columns("VENDA").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("VENDA").Visible = False
            ProdutoNotaDataGridView.Columns("VENDA").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("MVAI", "MVAI")
            ProdutoNotaDataGridView.Columns("MVAI").Width = 100
            ProdutoNotaDataGridView.Columns("MVAI").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("MVAI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("MVAI").Visible = False
            ProdutoNotaDataGridView.Columns("MVAI").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("MVAE", "MVAE")
            ProdutoNotaDataGridView.Columns("MVAE").Width = 100
            ProdutoNotaDataGridView.Columns("MVAE").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("MVAE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("MVAE").Visible = False
            ProdutoNotaDataGridView.Columns("MVAE").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("PSICO", "Psico")
            ProdutoNotaDataGridView.Columns("PSICO").Width = 100
            ProdutoNotaDataGridView.Columns("PSICO").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("PSICO").Visible = False

            ' COMPRA and IDENOTA are both hidden. IDENOTA holds Integer values.
            ProdutoNotaDataGridView.Columns.Add(oColCompra)
            ProdutoNotaDataGridView.Columns.Add("IDENOTA", "IDENOTA")
            ProdutoNotaDataGridView.Columns("IDENOTA").Width = 30
            ProdutoNotaDataGridView.Columns("IDENOTA").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("IDENOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("IDENOTA").ValueType = GetType(Integer)
            ProdutoNotaDataGridView.Columns("IDENOTA").Visible = False

            ProdutoNotaDataGridView.Columns.Add("CODCLASSIFICACAO", "CODCLASSIFICACAO")
            ProdutoNotaDataGridView.Columns("CODCLASSIFICACAO").Width = 100
            ProdutoNotaDataGridView.Columns("CODCLASSIFICACAO").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("CODCLASSIFICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("CODCLASSIFICACAO").Visible = False

            ' PERREDUCAO is added near the end but is visible, so it appears after the visible
            ' CFOP and IPI columns.
            ProdutoNotaDataGridView.Columns.Add(oReducao)

            ProdutoNotaDataGridView.Columns.Add("ALTERNATIVO", "ALTERNATIVO")
            ProdutoNotaDataGridView.Columns("ALTERNATIVO").Width = 100
            ProdutoNotaDataGridView.Columns("ALTERNATIVO").DefaultCellStyle.Font = _oFontMin
            ProdutoNotaDataGridView.Columns("ALTERNATIVO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ' The grid is left disabled once built, so the user cannot edit it until other code
            ' enables it. If an exception stops the build earlier, this line is skipped and the
            ' grid keeps its previous Enabled state with only some columns.
            ProdutoNotaDataGridView.Enabled = False

        Catch ex As Exception
            ' Any failure while building stops at the column that failed. Columns added before it
            ' stay in the grid.
            MessageBox.Show(Me, ex.Message, "Erro Desenhar GridView", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    ''' <summary>
    ''' Walks a control collection depth-first and sends the same message, with the same parameters,
    ''' to each control's window handle.
    ''' </summary>
    Private Sub DotComponents(ByRef oControls As Control.ControlCollection)

        Dim _oControl As Control
        ' Reading _oControl.Handle creates the control's window if it does not exist yet, so every
        ' control visited ends up with a handle.
        For Each _oControl In oControls

            ' The message and its packed parameter from clsWin32.MakeParam(2, 1) are the same for
            ' every control. Only the target handle changes.
            clsWin32.SendMessage(_oControl.Handle, &H128, clsWin32.MakeParam(2, 1), 0)

            ' The method recurses only into controls that have children, so leaf controls end the
            ' descent. There is no Try here, so an exception goes to the caller.
            If Not _oControl.Controls Is Nothing Then
                If _oControl.Controls.Count > 0 Then DotComponents(_oControl.Controls)
            End If
        Next
    End Sub


End Class
