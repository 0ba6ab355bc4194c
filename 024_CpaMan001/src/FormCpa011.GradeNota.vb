' Rebuilds the product grid ProdutoNotaDataGridView from nothing: it clears the grid, then defines
' 28 columns with their widths, fonts, alignment, value types and visibility. Most columns are
' plain text-box columns created by name through Columns.Add. Six are built as column objects
' first and added later at chosen positions. The TRIBUTADO combo column takes its options from a
' temporary ComboBox filled by Almevik.ProPublicas.FillCombo with the "TRIBUTACAO" key. When the
' build finishes, the grid is left disabled; any exception stops the build and is shown in a
' message box instead of propagating.
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of the Columns.Add calls sets the display order and the column indexes: CODIGO 0,
    ''' DESCRICAO 1, RECEBIDO 2, DESCONTO 3, UNITARIO 4, LIQUIDO 5, ORDEM 6, TRIBUTADO 7, TRIBUTACAO
    ''' 8, and so on, ending with FLAGPROD at 27. Code that reads cells by index depends on this
    ''' order. Each Name is also the key used by the Columns("...") lookups below.
    ''' </summary>
    Private Sub DesenharNota()
        Dim recebido As New DataGridViewTextBoxColumn
        Dim unitario As New DataGridViewTextBoxColumn
        Dim liquido As New DataGridViewTextBoxColumn
        Dim substituicao As New DataGridViewTextBoxColumn
        Dim desconto As New DataGridViewTextBoxColumn
        Dim compra As New DataGridViewTextBoxColumn
        Dim tributado As New DataGridViewComboBoxColumn
        ' Origem becomes the DataSource of the TRIBUTADO combo, so its strings are the only values
        ' those cells accept.
        Dim Origem As New List(Of String)
        ' rTributo is never placed on the form here; it only collects the items FillCombo loads,
        ' so they can be copied into Origem.
        Dim rTributo As New ComboBox

        Try
            ' Clearing both the columns and the rows lets the method run again on a grid that is
            ' already built without adding a second set of columns.
            ProdutoNotaDataGridView.Columns.Clear()
            ProdutoNotaDataGridView.Rows.Clear()

            desconto.Width = 80
            desconto.HeaderText = "DESC%"
            desconto.Name = "DESCONTO"
            desconto.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            desconto.DefaultCellStyle.Font = oFontMin
            ' A Decimal ValueType makes the grid convert typed text to Decimal when a cell edit is
            ' committed. Input that cannot be parsed raises the grid's DataError event instead of
            ' being stored as text.
            desconto.ValueType = GetType(Decimal)

            recebido.Name = "RECEBIDO"
            recebido.HeaderText = "RECEBIDO"
            recebido.Width = 73
            recebido.DefaultCellStyle.Font = oFontMin
            recebido.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            recebido.ValueType = GetType(Decimal)

            unitario.Name = "UNITARIO"
            unitario.HeaderText = "UNITÁRIO"
            unitario.Width = 73
            unitario.DefaultCellStyle.Font = oFontMin
            unitario.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            unitario.ValueType = GetType(Decimal)

            liquido.Name = "LIQUIDO"
            liquido.HeaderText = "LÍQUIDO"
            liquido.Width = 73
            liquido.DefaultCellStyle.Font = oFontMin
            liquido.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            liquido.ValueType = GetType(Decimal)

            substituicao.Name = "SUBSTITUICAO"
            substituicao.HeaderText = "SUBSTITUIÇÃO"
            substituicao.Width = 90
            substituicao.DefaultCellStyle.Font = oFontMin
            substituicao.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            substituicao.ValueType = GetType(Decimal)
            substituicao.Visible = True
            ' The items FillCombo places in rTributo for the "TRIBUTACAO" key become the options
            ' of the TRIBUTADO column.
            Almevik.ProPublicas.FillCombo(rTributo, "TRIBUTACAO", False, "", Nothing)
            ' The blank first entry lets a row have no tributação chosen. For example, if
            ' FillCombo loads 3 items, Origem holds 4 entries, and entry 0 is the empty one.
            Origem.Add("")
            For i = 0 To rTributo.Items.Count - 1
                ' Each option is stored in upper case, so values written into TRIBUTADO cells must
                ' be upper case as well. A combo cell whose value is missing from its list raises
                ' DataError when it is displayed.
                Origem.Add(rTributo.Items.Item(i).ToString.ToUpper)
            Next i

            tributado.Name = "TRIBUTADO"
            tributado.HeaderText = "TRIBUTADO"
            tributado.Width = 150
            tributado.DefaultCellStyle.Font = oFontMin
            tributado.CellTemplate = New DataGridViewComboBoxCell()
            ' With DisplayStyle Nothing, the cell shows no drop-down button and looks like plain
            ' text until it is edited.
            tributado.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            tributado.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' The DataSource is a plain List(Of String) with no DisplayMember or ValueMember, so
            ' each string is both the text shown and the cell value.
            tributado.DataSource = Origem

            compra.Name = "COMPRA"
            compra.HeaderText = "COMPRA"
            compra.Width = 73
            compra.DefaultCellStyle.Font = oFontMin
            compra.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            compra.ValueType = GetType(Decimal)
            ' compra is configured hidden here but is added only near the end, at index 25.
            compra.Visible = False

            ' Columns.Add(name, header) creates a text-box column; the first argument is the key
            ' used by the lookups that follow.
            ProdutoNotaDataGridView.Columns.Add("CODIGO", "CÓDIGO")
            ProdutoNotaDataGridView.Columns("CODIGO").Width = 75
            ProdutoNotaDataGridView.Columns("CODIGO").AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            ProdutoNotaDataGridView.Columns("CODIGO").DefaultCellStyle.Font = oFontMin
            ' The header font is set on the whole grid through the column's DataGridView, so it
            ' applies to every column header, not only CODIGO.
            ProdutoNotaDataGridView.Columns("CODIGO").DataGridView.ColumnHeadersDefaultCellStyle.Font = oFontMin

            ProdutoNotaDataGridView.Columns.Add("DESCRICAO", "DESCRIÇÃO")
            ProdutoNotaDataGridView.Columns("DESCRICAO").Width = 185
            ProdutoNotaDataGridView.Columns("DESCRICAO").DefaultCellStyle.Font = oFontMin
            ' The prepared column objects are placed right after DESCRICAO, in the order RECEBIDO,
            ' DESCONTO, UNITARIO, LIQUIDO. This is not the order in which they were configured
            ' above.
            ProdutoNotaDataGridView.Columns.Add(recebido)
            ProdutoNotaDataGridView.Columns.Add(desconto)
            ProdutoNotaDataGridView.Columns.Add(unitario)
            ProdutoNotaDataGridView.Columns.Add(liquido)

            ProdutoNotaDataGridView.Columns.Add("ORDEM", "SEQ.")
            ProdutoNotaDataGridView.Columns("ORDEM").Width = 30
            ProdutoNotaDataGridView.Columns("ORDEM").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("ORDEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' ORDEM holds Integer values, so typed input is converted to Integer rather than
            ' Decimal.
            ProdutoNotaDataGridView.Columns("ORDEM").ValueType = GetType(Integer)

            ' TRIBUTADO (text options from the combo) and TRIBUTACAO (a Decimal column added next)
            ' are separate columns and hold separate values.
            ProdutoNotaDataGridView.Columns.Add(tributado)

            ProdutoNotaDataGridView.Columns.Add("TRIBUTACAO", "TRIB.")
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").Width = 60
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").ValueType = GetType(Decimal)
            ProdutoNotaDataGridView.Columns("TRIBUTACAO").Visible = True

            ProdutoNotaDataGridView.Columns.Add("EMBALAGEM", "EMBALAGEM")
            ProdutoNotaDataGridView.Columns("EMBALAGEM").Width = 100
            ProdutoNotaDataGridView.Columns("EMBALAGEM").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' Hidden columns still store values that code can read and write; only the user cannot
            ' see them. Of the 28 columns, 14 are hidden and 14 are visible.
            ProdutoNotaDataGridView.Columns("EMBALAGEM").Visible = False
            ProdutoNotaDataGridView.Columns("EMBALAGEM").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("UNIDADE", "UNIDADE")
            ProdutoNotaDataGridView.Columns("UNIDADE").Width = 40
            ProdutoNotaDataGridView.Columns("UNIDADE").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' UNIDADE gets no ValueType, so its cells keep whatever object is assigned, without
            ' conversion.
            ProdutoNotaDataGridView.Columns("UNIDADE").Visible = False

            ProdutoNotaDataGridView.Columns.Add("SITUACAO", "SITUACAO")
            ProdutoNotaDataGridView.Columns("SITUACAO").Width = 40
            ProdutoNotaDataGridView.Columns("SITUACAO").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("SITUACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("SITUACAO").Visible = False

            ProdutoNotaDataGridView.Columns.Add("VALOR", "VALOR")
            ProdutoNotaDataGridView.Columns("VALOR").Width = 100
            ProdutoNotaDataGridView.Columns("VALOR").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("VALOR").Visible = False
            ProdutoNotaDataGridView.Columns("VALOR").ValueType = GetType(Decimal)


            ProdutoNotaDataGridView.Columns.Add("ICMS", "ICMS")
            ProdutoNotaDataGridView.Columns("ICMS").Width = 70
            ProdutoNotaDataGridView.Columns("ICMS").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("ICMS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("ICMS").Visible = True
            ProdutoNotaDataGridView.Columns("ICMS").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("IPI", "IPI")
            ProdutoNotaDataGridView.Columns("IPI").Width = 70
            ProdutoNotaDataGridView.Columns("IPI").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("IPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("IPI").Visible = True
            ProdutoNotaDataGridView.Columns("IPI").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("PIPI", "PIPI")
            ProdutoNotaDataGridView.Columns("PIPI").Width = 40
            ProdutoNotaDataGridView.Columns("PIPI").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("PIPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("PIPI").Visible = False
            ProdutoNotaDataGridView.Columns("PIPI").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("CFOP", "CFOP")
            ProdutoNotaDataGridView.Columns("CFOP").Width = 40
            ProdutoNotaDataGridView.Columns("CFOP").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("CFOP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' CFOP also has no ValueType and stays visible.
            ProdutoNotaDataGridView.Columns("CFOP").Visible = True

            ' substituicao was configured earlier but is inserted here, after CFOP, at index 17.
            ProdutoNotaDataGridView.Columns.Add(substituicao)

            ProdutoNotaDataGridView.Columns.Add("ALTERNATIVO", "ALTERNATIVO")
            ProdutoNotaDataGridView.Columns("ALTERNATIVO").Width = 100
            ProdutoNotaDataGridView.Columns("ALTERNATIVO").DefaultCellStyle.Font = oFontMin
            ' ALTERNATIVO never sets Visible, so it keeps the default and is shown.
            ProdutoNotaDataGridView.Columns("ALTERNATIVO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ProdutoNotaDataGridView.Columns.Add("ESTOQUE", "ESTOQUE")
            ProdutoNotaDataGridView.Columns("ESTOQUE").Width = 100
            ProdutoNotaDataGridView.Columns("ESTOQUE").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("ESTOQUE").Visible = False
            ProdutoNotaDataGridView.Columns("ESTOQUE").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("PMU", "PMU")
            ProdutoNotaDataGridView.Columns("PMU").Width = 100
            ProdutoNotaDataGridView.Columns("PMU").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("PMU").Visible = False
            ProdutoNotaDataGridView.Columns("PMU").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("VENDA", "VENDA")
            ProdutoNotaDataGridView.Columns("VENDA").Width = 100
            ProdutoNotaDataGridView.Columns("VENDA").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("VENDA").Visible = False
            ProdutoNotaDataGridView.Columns("VENDA").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("MVAI", "MVAI")
            ProdutoNotaDataGridView.Columns("MVAI").Width = 100
            ProdutoNotaDataGridView.Columns("MVAI").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("MVAI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("MVAI").Visible = False
            ProdutoNotaDataGridView.Columns("MVAI").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("MVAE", "MVAE")
            ProdutoNotaDataGridView.Columns("MVAE").Width = 100
            ProdutoNotaDataGridView.Columns("MVAE").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("MVAE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("MVAE").Visible = False
            ProdutoNotaDataGridView.Columns("MVAE").ValueType = GetType(Decimal)

            ProdutoNotaDataGridView.Columns.Add("PSICO", "Psico")
            ProdutoNotaDataGridView.Columns("PSICO").Width = 100
            ProdutoNotaDataGridView.Columns("PSICO").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("PSICO").Visible = False

            ' compra goes in at index 25, after PSICO, and stays hidden as configured above.
            ProdutoNotaDataGridView.Columns.Add(compra)

            ProdutoNotaDataGridView.Columns.Add("IDENOTA", "IDENOTA")
            ProdutoNotaDataGridView.Columns("IDENOTA").Width = 30
            ProdutoNotaDataGridView.Columns("IDENOTA").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("IDENOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' IDENOTA is a hidden Integer column at index 26.
            ProdutoNotaDataGridView.Columns("IDENOTA").ValueType = GetType(Integer)
            ProdutoNotaDataGridView.Columns("IDENOTA").Visible = False


            ProdutoNotaDataGridView.Columns.Add("FLAGPROD", "FLAGPROD")
            ProdutoNotaDataGridView.Columns("FLAGPROD").Width = 40
            ProdutoNotaDataGridView.Columns("FLAGPROD").DefaultCellStyle.Font = oFontMin
            ProdutoNotaDataGridView.Columns("FLAGPROD").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutoNotaDataGridView.Columns("FLAGPROD").Visible = False

            ' Once built, the grid takes no user input until Enabled is set back to True.
            ProdutoNotaDataGridView.Enabled = False
        Catch ex As Exception
            ' An exception thrown partway, for example by FillCombo, leaves the columns added so
            ' far in place. It also skips the disabling step, so the grid can remain enabled with
            ' an incomplete layout.
            MessageBox.Show(ex.Message, "Erro Desenhar GridView", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
