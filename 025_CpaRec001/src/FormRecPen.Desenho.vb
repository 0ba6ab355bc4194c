' Builds the column layout of the products grid, ProdutosDataGridView, and then disables the grid.
' Desenhar first empties the grid, then creates and configures nineteen column objects, one of
' them a drop-down. It then adds 51 columns in a fixed order, mixing those objects with columns
' created directly by name through Columns.Add. The drop-down's choices come from a ComboBox that
' is never shown, filled by ProPublicas.FillCombo under the key "TRIBUTACAO" and copied in upper
' case after a leading blank entry. Every column uses the form's _oFontMin font, and most numeric
' columns are typed as Decimal and right-aligned. Any exception is caught and shown in a message
' box, and whatever was built up to that point stays in the grid.
Imports Auxiliares
Imports Conexao
Imports Almevik
Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Safe to call more than once, because it clears the grid before adding anything. Each column
    ''' is found through its Name, not its header text, when Columns("...") is used. So "ORDEM" is
    ''' looked up by that name although its header reads "SEQ.", and "SITUACAO" although it shows
    ''' "CST".
    ''' </summary>
    Private Sub Desenhar()
        ' The column objects are created up front so each can be fully configured before it is
        ' added. Their position in the grid depends only on when Columns.Add is called, not on the
        ' order they are declared or configured.
        Dim oColREC As New DataGridViewTextBoxColumn
        Dim oColUNIT As New DataGridViewTextBoxColumn
        Dim oColLIQ As New DataGridViewTextBoxColumn
        Dim oColCONV As New DataGridViewTextBoxColumn
        Dim oColDC As New DataGridViewTextBoxColumn
        Dim oColOutros As New DataGridViewTextBoxColumn
        Dim oColFrete As New DataGridViewTextBoxColumn
        Dim oColCMP As New DataGridViewTextBoxColumn
        Dim oColSUB As New DataGridViewTextBoxColumn
        ' The only column that is not a text box; its cells choose from the list built further
        ' down.
        Dim oColtrib As New DataGridViewComboBoxColumn
        Dim oColICMSRET As New DataGridViewTextBoxColumn
        Dim oColICMSSUB As New DataGridViewTextBoxColumn
        Dim oColMVA As New DataGridViewTextBoxColumn
        Dim oColBASE As New DataGridViewTextBoxColumn
        Dim oColBASERET As New DataGridViewTextBoxColumn
        Dim oColBASEST As New DataGridViewTextBoxColumn
        Dim oColPERFCP As New DataGridViewTextBoxColumn
        Dim oColVLRFCP As New DataGridViewTextBoxColumn
        Dim oColPERREDUCAO As New DataGridViewTextBoxColumn

        ' lsta receives the drop-down choices. cmbx is never placed on the form; it only serves as
        ' the container FillCombo populates, so that its items can be copied.
        Dim lsta As New List(Of String)
        Dim cmbx As New ComboBox
        Try
            ' Both collections are emptied so the layout starts from zero columns; otherwise the
            ' Add calls below would place the new columns after any left from an earlier call.
            ProdutosDataGridView.Columns.Clear()
            ProdutosDataGridView.Rows.Clear()
            ' Widths are in pixels; most numeric columns use 73 or 90.
            oColDC.Width = 80
            oColDC.HeaderText = "DESC%"
            oColDC.Name = "DESCONTO"
            ' Right alignment is used on the numeric columns so that figures line up at their
            ' right edge.
            oColDC.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColDC.DefaultCellStyle.Font = Me._oFontMin
            ' With a Decimal ValueType, the grid parses typed text and formats stored values as
            ' Decimal. Text that cannot be parsed, such as letters, raises the grid's DataError
            ' event instead of being stored. The same rule applies to every column given this type
            ' below.
            oColDC.ValueType = GetType(Decimal)
            ' Configured second but added fourth. DESCONTO, configured first, is added sixth, so
            ' configuration order says nothing about grid position.
            oColREC.Name = "RECEBIDO"
            oColREC.HeaderText = "RECEBIDO"
            oColREC.Width = 73
            oColREC.DefaultCellStyle.Font = Me._oFontMin
            oColREC.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColREC.ValueType = GetType(Decimal)
            oColUNIT.Name = "UNITARIO"
            oColUNIT.HeaderText = "UNITÁRIO"
            oColUNIT.Width = 73
            oColUNIT.DefaultCellStyle.Font = Me._oFontMin
            oColUNIT.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColUNIT.ValueType = GetType(Decimal)
            oColLIQ.Name = "LIQUIDO"
            oColLIQ.HeaderText = "LÍQUIDO"
            oColLIQ.Width = 73
            oColLIQ.DefaultCellStyle.Font = Me._oFontMin
            oColLIQ.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColLIQ.ValueType = GetType(Decimal)
            oColSUB.Name = "SUBSTITUICAO"
            oColSUB.HeaderText = "SUBSTITUIÇÃO"
            oColSUB.Width = 90
            oColSUB.DefaultCellStyle.Font = Me._oFontMin
            oColSUB.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColSUB.ValueType = GetType(Decimal)
            oColSUB.Visible = True
            oColOutros.Name = "Outros"
            oColOutros.HeaderText = "Outros"
            oColOutros.Width = 90
            oColOutros.DefaultCellStyle.Font = Me._oFontMin
            oColOutros.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColOutros.ValueType = GetType(Decimal)
            oColOutros.Visible = True
            oColFrete.Name = "Frete"
            oColFrete.HeaderText = "Frete"
            oColFrete.Width = 90
            oColFrete.DefaultCellStyle.Font = Me._oFontMin
            oColFrete.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColFrete.ValueType = GetType(Decimal)
            oColFrete.Visible = True
            oColMVA.Name = "MVA"
            oColMVA.HeaderText = "MVA"
            oColMVA.Width = 90
            oColMVA.DefaultCellStyle.Font = Me._oFontMin
            oColMVA.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColMVA.ValueType = GetType(Decimal)
            oColMVA.Visible = True
            oColBASE.Name = "BASE"
            oColBASE.HeaderText = "Base"
            oColBASE.Width = 90
            oColBASE.DefaultCellStyle.Font = Me._oFontMin
            oColBASE.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColBASE.ValueType = GetType(Decimal)
            oColBASE.Visible = True
            oColBASERET.Name = "BASERET"
            oColBASERET.HeaderText = "Base Retida"
            oColBASERET.Width = 90
            oColBASERET.DefaultCellStyle.Font = Me._oFontMin
            oColBASERET.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColBASERET.ValueType = GetType(Decimal)
            oColBASERET.Visible = True
            oColBASEST.Name = "BASEST"
            oColBASEST.HeaderText = "Base ST"
            oColBASEST.Width = 90
            oColBASEST.DefaultCellStyle.Font = Me._oFontMin
            oColBASEST.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColBASEST.ValueType = GetType(Decimal)
            oColBASEST.Visible = True

            oColPERFCP.Name = "PERFCP"
            oColPERFCP.HeaderText = "FCP %"
            oColPERFCP.Width = 90
            oColPERFCP.DefaultCellStyle.Font = Me._oFontMin
            oColPERFCP.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColPERFCP.ValueType = GetType(Decimal)
            oColPERFCP.Visible = True

            oColVLRFCP.Name = "VLRFCP"
            oColVLRFCP.HeaderText = "FCP $"
            oColVLRFCP.Width = 90
            oColVLRFCP.DefaultCellStyle.Font = Me._oFontMin
            oColVLRFCP.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColVLRFCP.ValueType = GetType(Decimal)
            oColVLRFCP.Visible = True

            oColPERREDUCAO.Name = "PERREDUCAO"
            oColPERREDUCAO.HeaderText = "REDUÇÃO %"
            oColPERREDUCAO.Width = 90
            oColPERREDUCAO.DefaultCellStyle.Font = Me._oFontMin
            oColPERREDUCAO.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColPERREDUCAO.ValueType = GetType(Decimal)
            oColPERREDUCAO.Visible = True

            ' Built like the other numeric columns but hidden, so its cells can hold values read
            ' and written by name while the user never sees them.
            oColCONV.Name = "CONVERSOR"
            oColCONV.HeaderText = "CONVERSOR"
            oColCONV.Width = 73
            oColCONV.DefaultCellStyle.Font = Me._oFontMin
            oColCONV.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColCONV.ValueType = GetType(Decimal)
            oColCONV.Visible = False
            ' The loop below copies whatever items cmbx holds after this call. If FillCombo adds
            ' none, the drop-down offers only the blank entry.
            ProPublicas.FillCombo(cmbx, "TRIBUTACAO", False, "", Nothing)
            ' A fresh list is built on each call, so the choices reflect what FillCombo produced
            ' at that moment.
            lsta = New List(Of String)
            ' The blank first entry makes an empty string one of the valid choices. A combo cell
            ' whose value is not among its items raises DataError, so without this entry an empty
            ' value would fail.
            lsta.Add("") ' Adiciona valor vazio.
            ' Loop através de cada item de cmbx.
            For ix As Integer = 0 To cmbx.Items.Count - 1
                ' Each item is converted with ToString.ToUpper, so a cell value must match the
                ' upper-case form. An item read as "abc" is offered as "ABC", and assigning "abc"
                ' to a cell would match no choice.
                lsta.Add(cmbx.Items(ix).ToString.ToUpper) ' Adiciona item da lista de cmbx.
            Next
            oColtrib.Name = "TRIBUTADO"
            oColtrib.HeaderText = "TRIBUTADO"
            oColtrib.Width = 100
            oColtrib.DefaultCellStyle.Font = Me._oFontMin
            oColtrib.CellTemplate = New DataGridViewComboBoxCell
            ' With DisplayStyle Nothing, the cell is drawn without a drop-down button when it is
            ' not being edited, so the column looks like plain text until the user enters a cell.
            oColtrib.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            oColtrib.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ' No ValueType is set on this column; its cell values are the strings taken from lsta.
            oColtrib.DataSource = lsta
            oColCMP.Name = "COMPRA"
            oColCMP.HeaderText = "COMPRA"
            oColCMP.Width = 73
            oColCMP.DefaultCellStyle.Font = Me._oFontMin
            oColCMP.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColCMP.ValueType = GetType(Decimal)
            ' COMPRA is hidden like CONVERSOR; it is added later, among the other hidden columns,
            ' at index 29.
            oColCMP.Visible = False
            oColICMSRET.Name = "ICMSRET"
            oColICMSRET.HeaderText = "ICMS Retida"
            oColICMSRET.Width = 90
            oColICMSRET.DefaultCellStyle.Font = Me._oFontMin
            oColICMSRET.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColICMSRET.ValueType = GetType(Decimal)
            oColICMSRET.Visible = True
            oColICMSSUB.Name = "ICMSSUBSTITUTO"
            oColICMSSUB.HeaderText = "ICMS SUBSTITUTO"
            oColICMSSUB.Width = 90
            oColICMSSUB.DefaultCellStyle.Font = Me._oFontMin
            oColICMSSUB.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            oColICMSSUB.ValueType = GetType(Decimal)
            oColICMSSUB.Visible = True
            ' Columns.Add(name, header) creates a text box column with no ValueType. CODIGO, and
            ' every other column added this way without a ValueType line, keeps whatever object is
            ' assigned to a cell instead of converting it to Decimal.
            ProdutosDataGridView.Columns.Add("CODIGO", "CÓDIGO")
            ProdutosDataGridView.Columns("CODIGO").Width = 90
            ' NotSet makes this column follow the grid's AutoSizeColumnsMode, so the width of 90
            ' holds only while the grid does not auto-size its columns.
            ProdutosDataGridView.Columns("CODIGO").AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
            ProdutosDataGridView.Columns("CODIGO").DefaultCellStyle.Font = Me._oFontMin
            ' This goes from the column back to its grid and sets the header font for every
            ' column, not just CODIGO; it is the only place the header font is set.
            ProdutosDataGridView.Columns("CODIGO").DataGridView.ColumnHeadersDefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns.Add("DESCRICAO", "DESCRIÇÃO")
            ProdutosDataGridView.Columns("DESCRICAO").Width = 185
            ProdutosDataGridView.Columns("DESCRICAO").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns.Add("PEDIDO", "PEDIDO")
            ProdutosDataGridView.Columns("PEDIDO").Width = 73
            ProdutosDataGridView.Columns("PEDIDO").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("PEDIDO").ValueType = GetType(Decimal)
            ' The call order fixes positions: CODIGO 0, DESCRICAO 1, PEDIDO 2, RECEBIDO 3, FALTAS
            ' 4, DESCONTO 5, UNITARIO 6, LIQUIDO 7. Any row added with a positional value array
            ' must supply its values in this order.
            ProdutosDataGridView.Columns.Add(oColREC)
            ProdutosDataGridView.Columns.Add("FALTAS", "FALTAS")
            ProdutosDataGridView.Columns("FALTAS").Width = 73
            ProdutosDataGridView.Columns("FALTAS").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("FALTAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("FALTAS").ValueType = GetType(Decimal)
            ProdutosDataGridView.Columns.Add(oColDC)

            ProdutosDataGridView.Columns.Add(oColUNIT)
            ProdutosDataGridView.Columns.Add(oColLIQ)

            ' ORDEM sits at index 8 and is the only column typed Integer. Text such as 2.5 cannot
            ' be parsed as Integer and raises DataError.
            ProdutosDataGridView.Columns.Add("ORDEM", "SEQ.")
            ProdutosDataGridView.Columns("ORDEM").Width = 30
            ProdutosDataGridView.Columns("ORDEM").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("ORDEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("ORDEM").ValueType = GetType(Integer)
            ' TRIBUTADO lands at index 9, directly before TRIBUTACAO at index 10. The two have
            ' different names and types: the first holds the chosen text, the second a Decimal.
            ProdutosDataGridView.Columns.Add(oColtrib)

            ProdutosDataGridView.Columns.Add("TRIBUTACAO", "TRIB.")
            ProdutosDataGridView.Columns("TRIBUTACAO").Width = 60
            ProdutosDataGridView.Columns("TRIBUTACAO").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("TRIBUTACAO").ValueType = GetType(Decimal)
            ProdutosDataGridView.Columns("TRIBUTACAO").Visible = True
            ProdutosDataGridView.Columns.Add("ICMS", "ICMS")
            ProdutosDataGridView.Columns("ICMS").Width = 70
            ProdutosDataGridView.Columns("ICMS").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("ICMS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("ICMS").Visible = True
            ProdutosDataGridView.Columns("ICMS").ValueType = GetType(Decimal)

            ' SUBSTITUICAO goes at index 12, after ICMS at 11 and before EMBALAGEM at 13.
            ProdutosDataGridView.Columns.Add(oColSUB)
            ProdutosDataGridView.Columns.Add("EMBALAGEM", "EMBALAGEM")
            ProdutosDataGridView.Columns("EMBALAGEM").Width = 90
            ProdutosDataGridView.Columns("EMBALAGEM").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("EMBALAGEM").ValueType = GetType(Decimal)

            ' UNIDADE is added at index 14, gets no ValueType and is then hidden, so it carries
            ' data without taking space on screen.
            ProdutosDataGridView.Columns.Add("UNIDADE", "UNIDADE")
            ProdutosDataGridView.Columns("UNIDADE").Width = 40
            ProdutosDataGridView.Columns("UNIDADE").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("UNIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ProdutosDataGridView.Columns("UNIDADE").Visible = False

            ' SITUACAO has no ValueType, so a value assigned as the text "060" stays "060". A
            ' Decimal column would store it as 60.
            ProdutosDataGridView.Columns.Add("SITUACAO", "CST")
            ProdutosDataGridView.Columns("SITUACAO").Width = 40
            ProdutosDataGridView.Columns("SITUACAO").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("SITUACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("SITUACAO").Visible = True

            ' VALOR, at index 16, is a hidden Decimal column; IPI at 17 is visible, and PIPI at 18
            ' is hidden.
            ProdutosDataGridView.Columns.Add("VALOR", "VALOR")
            ProdutosDataGridView.Columns("VALOR").Width = 100
            ProdutosDataGridView.Columns("VALOR").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("VALOR").Visible = False
            ProdutosDataGridView.Columns("VALOR").ValueType = GetType(Decimal)

            ProdutosDataGridView.Columns.Add("IPI", "IPI")
            ProdutosDataGridView.Columns("IPI").Width = 70
            ProdutosDataGridView.Columns("IPI").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("IPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("IPI").Visible = True
            ProdutosDataGridView.Columns("IPI").ValueType = GetType(Decimal)
            ProdutosDataGridView.Columns.Add("PIPI", "PIPI")
            ProdutosDataGridView.Columns("PIPI").Width = 40
            ProdutosDataGridView.Columns("PIPI").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("PIPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("PIPI").Visible = False
            ProdutosDataGridView.Columns("PIPI").ValueType = GetType(Decimal)
            ' CFOP, at index 19, also has no ValueType and keeps values exactly as assigned.
            ProdutosDataGridView.Columns.Add("CFOP", "CFOP")
            ProdutosDataGridView.Columns("CFOP").Width = 40
            ProdutosDataGridView.Columns("CFOP").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("CFOP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("CFOP").Visible = True

            ProdutosDataGridView.Columns.Add("ALTERNATIVO", "ALTERNATIVO")
            ProdutosDataGridView.Columns("ALTERNATIVO").Width = 100
            ProdutosDataGridView.Columns("ALTERNATIVO").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("ALTERNATIVO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ' LOTE, at index 21, sets no alignment, so it uses the grid's default instead of the
            ' right alignment of its neighbours.
            ProdutosDataGridView.Columns.Add("LOTE", "LOTE")
            ProdutosDataGridView.Columns("LOTE").Width = 100
            ProdutosDataGridView.Columns("LOTE").DefaultCellStyle.Font = Me._oFontMin

            ' Every column added from ESTOQUE at index 22 through NCM at index 38 is hidden, so
            ' these columns only carry per-row data that is reached by name.
            ProdutosDataGridView.Columns.Add("ESTOQUE", "ESTOQUE")
            ProdutosDataGridView.Columns("ESTOQUE").Width = 100
            ProdutosDataGridView.Columns("ESTOQUE").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("ESTOQUE").Visible = False
            ProdutosDataGridView.Columns("ESTOQUE").ValueType = GetType(Decimal)

            ProdutosDataGridView.Columns.Add("PMU", "PMU")
            ProdutosDataGridView.Columns("PMU").Width = 100
            ProdutosDataGridView.Columns("PMU").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("PMU").Visible = False
            ProdutosDataGridView.Columns("PMU").ValueType = GetType(Decimal)

            ProdutosDataGridView.Columns.Add("VENDA", "VENDA")
            ProdutosDataGridView.Columns("VENDA").Width = 100
            ProdutosDataGridView.Columns("VENDA").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("VENDA").Visible = False
            ProdutosDataGridView.Columns("VENDA").ValueType = GetType(Decimal)
            ProdutosDataGridView.Columns.Add("MVAI", "MVAI")
            ProdutosDataGridView.Columns("MVAI").Width = 100
            ProdutosDataGridView.Columns("MVAI").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("MVAI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("MVAI").Visible = False
            ProdutosDataGridView.Columns("MVAI").ValueType = GetType(Decimal)

            ProdutosDataGridView.Columns.Add("MVAE", "MVAE")
            ProdutosDataGridView.Columns("MVAE").Width = 100
            ProdutosDataGridView.Columns("MVAE").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("MVAE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("MVAE").Visible = False
            ProdutosDataGridView.Columns("MVAE").ValueType = GetType(Decimal)
            ' PSICO and FIXA, at indices 27 and 28, get no ValueType and keep values as assigned.
            ProdutosDataGridView.Columns.Add("PSICO", "Psico")
            ProdutosDataGridView.Columns("PSICO").Width = 100
            ProdutosDataGridView.Columns("PSICO").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("PSICO").Visible = False

            ProdutosDataGridView.Columns.Add("FIXA", "FIXA")
            ProdutosDataGridView.Columns("FIXA").Width = 100
            ProdutosDataGridView.Columns("FIXA").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("FIXA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("FIXA").Visible = False
            ' The pre-built COMPRA column is inserted here at index 29, between FIXA and KIT.
            ProdutosDataGridView.Columns.Add(oColCMP)

            ProdutosDataGridView.Columns.Add("KIT", "KIT")
            ProdutosDataGridView.Columns("KIT").Width = 100
            ProdutosDataGridView.Columns("KIT").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("KIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("KIT").Visible = False

            ProdutosDataGridView.Columns.Add("MARGEM", "MARGEM")
            ProdutosDataGridView.Columns("MARGEM").Width = 100
            ProdutosDataGridView.Columns("MARGEM").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("MARGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ProdutosDataGridView.Columns("MARGEM").Visible = False


            ProdutosDataGridView.Columns.Add("VPEDIDO", "VPEDIDO")
            ProdutosDataGridView.Columns("VPEDIDO").Width = 100
            ProdutosDataGridView.Columns("VPEDIDO").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("VPEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ProdutosDataGridView.Columns("VPEDIDO").Visible = False

            ProdutosDataGridView.Columns.Add("ALTERACAD", "ALTERACAD")
            ProdutosDataGridView.Columns("ALTERACAD").Width = 100
            ProdutosDataGridView.Columns("ALTERACAD").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("ALTERACAD").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("ALTERACAD").Visible = False
            ' The C-prefixed columns CPIS and CCOFINS are untyped, while their V-prefixed partners
            ' VPIS and VCOFINS are Decimal.
            ProdutosDataGridView.Columns.Add("CPIS", "CPIS")
            ProdutosDataGridView.Columns("CPIS").Width = 70
            ProdutosDataGridView.Columns("CPIS").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("CPIS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ProdutosDataGridView.Columns("CPIS").Visible = False
            ProdutosDataGridView.Columns.Add("VPIS", "VPIS")
            ProdutosDataGridView.Columns("VPIS").Width = 70
            ProdutosDataGridView.Columns("VPIS").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("VPIS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ProdutosDataGridView.Columns("VPIS").Visible = False
            ProdutosDataGridView.Columns("VPIS").ValueType = GetType(Decimal)
            ProdutosDataGridView.Columns.Add("CCOFINS", "CCOFINS")
            ProdutosDataGridView.Columns("CCOFINS").Width = 70
            ProdutosDataGridView.Columns("CCOFINS").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("CCOFINS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("CCOFINS").Visible = False
            ProdutosDataGridView.Columns.Add("VCOFINS", "VCOFINS")
            ProdutosDataGridView.Columns("VCOFINS").Width = 70
            ProdutosDataGridView.Columns("VCOFINS").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("VCOFINS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

            ProdutosDataGridView.Columns("VCOFINS").Visible = False
            ProdutosDataGridView.Columns("VCOFINS").ValueType = GetType(Decimal)
            ProdutosDataGridView.Columns.Add("NCM", "NCM")
            ProdutosDataGridView.Columns("NCM").Width = 70
            ProdutosDataGridView.Columns("NCM").DefaultCellStyle.Font = Me._oFontMin
            ProdutosDataGridView.Columns("NCM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            ProdutosDataGridView.Columns("NCM").Visible = False

            ' The remaining twelve pre-built columns go at the end, at indices 39 to 50, with
            ' ICMSSUBSTITUTO last. Of these, only CONVERSOR at index 48 is hidden.
            ProdutosDataGridView.Columns.Add(oColOutros)
            ProdutosDataGridView.Columns.Add(oColFrete)
            ProdutosDataGridView.Columns.Add(oColMVA)
            ProdutosDataGridView.Columns.Add(oColBASE)
            ProdutosDataGridView.Columns.Add(oColBASERET)
            ProdutosDataGridView.Columns.Add(oColBASEST)
            ProdutosDataGridView.Columns.Add(oColPERFCP)
            ProdutosDataGridView.Columns.Add(oColVLRFCP)
            ProdutosDataGridView.Columns.Add(oColPERREDUCAO)
            ProdutosDataGridView.Columns.Add(oColCONV)
            ProdutosDataGridView.Columns.Add(oColICMSRET)
            ProdutosDataGridView.Columns.Add(oColICMSSUB)
            ' Disabling comes last, so it happens only when every step above succeeded. The grid
            ' then ignores mouse and keyboard input until Enabled is set back to True.
            ProdutosDataGridView.Enabled = False
        Catch ex As Exception
            ' On any exception, the message is shown owned by this form with the caption "Erro
            ' Desenhar GridView" and the method returns normally. Columns added before the failure
            ' stay in the grid, and the grid remains enabled because the disabling step is
            ' skipped.
            MessageBox.Show(Me, ex.Message, "Erro Desenhar GridView", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
