' Builds the column layout of a sales-item DataGridView, and empties its rows whenever it is
' called. The single shared method clears the grid's rows and then, only while the grid has no
' columns, adds a fixed sequence of named text-box columns. A few columns are shown, most are
' hidden, and each has a declared ValueType. The bCheck flag chooses between two visible layouts,
' but only on the call that builds the columns. Any failure comes back as a plain Exception whose
' message is prefixed with the method name.
Imports System.Security.Cryptography


Imports Componentes.VB.ClassGeraPaf.ClassGeraPaf


Imports ACBrUtil
Imports ACBrMonitor2SATClass


Imports Almevik.ProClass
Imports Identificacao.IdentificacaoClass
Imports ClassPrint

Partial Public Class FuncoesClass

    ''' <summary>
    ''' Callers pass the grid to prepare. bCheck swaps which identifying columns are shown. The grid
    ''' is changed in place and never reassigned, so ByRef has no effect on the result. The first
    ''' call on a fresh grid fixes both the columns and their visibility. A later call with the
    ''' opposite bCheck only clears rows and leaves the earlier layout as it was.
    ''' </summary>
    Public Shared Sub Desenhar(ByRef dgvAux As DataGridView, ByVal bCheck As Boolean)

        ' The quantity column is created before the Try so it can be configured field by field
        ' before being added. On calls where the grid already has columns, this instance is built
        ' and then discarded without ever being added.
        Dim oTextBoxColumn As New DataGridViewTextBoxColumn

        Try

            ' Rows are cleared on every call, even when the columns already exist, so the method
            ' also serves to empty an already-built grid. For a data-bound grid, DataGridView
            ' refuses to clear Rows directly and throws. That exception lands in the Catch below
            ' and is rewrapped.
            dgvAux.Rows.Clear()

            ' This guard makes column creation happen once per grid instance. Adding the same
            ' names again would put a second set of columns after the first. Lookups such as
            ' Columns("NRO_SEQ") would then be ambiguous. Because of the guard, the visibility
            ' settings below are never recomputed from bCheck.
            If dgvAux.ColumnCount = 0 Then
                With dgvAux

                    ' Columns.Add(name, header) creates a text-box column whose Name is the lookup
                    ' key used by every Columns("...") line that follows. The order of Add calls
                    ' is the display order and the index order. Inserting a column anywhere shifts
                    ' the index of every later one.
                    .Columns.Add("NRO_SEQ", "")
                    .Columns("NRO_SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("NRO_SEQ").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    ' NRO_SEQ, COD_PRODUTO, COD_UNIDADE and COD_TRIBUTACAO are shown only when
                    ' bCheck is True. COD_TIPO_PRODUTO and IDE_PROMO use the inverse. So with
                    ' bCheck True the sequence, code, unit and T columns appear, and with bCheck
                    ' False the type and promo columns appear instead.
                    .Columns("NRO_SEQ").Visible = bCheck
                    .Columns("NRO_SEQ").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("NRO_SEQ").ValueType = GetType(String)

                    ' This column has the inverse rule from its neighbours: with bCheck = False it
                    ' is the visible "T" column. COD_TRIBUTACAO, also headed "T", is visible only
                    ' when bCheck is True. So exactly one "T" header shows in either layout.
                    .Columns.Add("COD_TIPO_PRODUTO", "T")
                    .Columns("COD_TIPO_PRODUTO").Visible = Not bCheck
                    .Columns("COD_TIPO_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("COD_TIPO_PRODUTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("COD_TIPO_PRODUTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("COD_TIPO_PRODUTO").ValueType = GetType(String)

                    ' Headed "Código" and left-aligned. Because Visible follows bCheck, callers
                    ' that build the grid with bCheck False will not see the code, although the
                    ' cell still exists and can be read by name.
                    .Columns.Add("COD_PRODUTO", "Código")
                    .Columns("COD_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("COD_PRODUTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("COD_PRODUTO").Visible = bCheck
                    .Columns("COD_PRODUTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("COD_PRODUTO").ValueType = GetType(String)

                    ' DSC_PRODUTO is one of the columns that stay visible whatever bCheck is. The
                    ' others are CANCELADO, VALOR_VENDA2, QTD_PEDIDO, VALOR_TOTAL, PER_DESCONTO2,
                    ' VLR_DESCONTO2 and VLR_TOTAL_FINAL.
                    .Columns.Add("DSC_PRODUTO", "Produto")
                    .Columns("DSC_PRODUTO").Visible = True
                    .Columns("DSC_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("DSC_PRODUTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("DSC_PRODUTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("DSC_PRODUTO").ValueType = GetType(String)
                    ' Within this method, ReadOnly is set only on the description column. No other
                    ' column is marked read-only here, so whether the rest can be edited depends
                    ' on the grid's own settings.
                    .Columns("DSC_PRODUTO").ReadOnly = True

                    ' No alignment is set for COD_UNIDADE or COD_TRIBUTACAO, so they use the
                    ' grid's default cell style rather than the bottom alignments given to their
                    ' neighbours.
                    .Columns.Add("COD_UNIDADE", "Un")
                    .Columns("COD_UNIDADE").Visible = bCheck
                    .Columns("COD_UNIDADE").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("COD_UNIDADE").ValueType = GetType(String)

                    .Columns.Add("COD_TRIBUTACAO", "T")
                    .Columns("COD_TRIBUTACAO").Visible = bCheck
                    .Columns("COD_TRIBUTACAO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("COD_TRIBUTACAO").ValueType = GetType(String)

                    ' Only the header alignment is set here. Cell text in CANCELADO uses the grid
                    ' default alignment, unlike most visible columns, which set both.
                    .Columns.Add("CANCELADO", "S")
                    .Columns("CANCELADO").Visible = True
                    .Columns("CANCELADO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("CANCELADO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("CANCELADO").ValueType = GetType(String)


                    ' From here on, most columns are hidden from the start and only carry per-item
                    ' data by name. A hidden DataGridView column still holds cell values, so code
                    ' can write and read them like any visible column.
                    .Columns.Add("STS_ITEM", "STS_ITEM")
                    .Columns("STS_ITEM").Visible = False
                    .Columns("STS_ITEM").ValueType = GetType(String)

                    ' The Decimal ValueType marks these hidden columns as holding numbers rather
                    ' than formatted text. Code filling them should assign numeric values. The
                    ' visible money columns, by contrast, are typed String.
                    .Columns.Add("QTA_ESTOQUE", "QTA_ESTOQUE")
                    .Columns("QTA_ESTOQUE").Visible = False
                    .Columns("QTA_ESTOQUE").ValueType = GetType(Decimal)

                    .Columns.Add("QTA_EMBALAGEM", "QTA_EMBALAGEM")
                    .Columns("QTA_EMBALAGEM").Visible = False
                    .Columns("QTA_EMBALAGEM").ValueType = GetType(Decimal)

                    .Columns.Add("VALOR_PMU", "VALOR_PMU")
                    .Columns("VALOR_PMU").Visible = False
                    .Columns("VALOR_PMU").ValueType = GetType(Decimal)

                    .Columns.Add("VALOR_COMPRA", "VALOR_COMPRA")
                    .Columns("VALOR_COMPRA").Visible = False
                    .Columns("VALOR_COMPRA").ValueType = GetType(Decimal)

                    ' Hidden, yet styled exactly like the visible VALOR_VENDA2 beneath it and
                    ' given the same "Unitário" header. The styling takes effect only if some code
                    ' later sets Visible to True.
                    .Columns.Add("VALOR_VENDA", "Unitário")
                    .Columns("VALOR_VENDA").Visible = False
                    .Columns("VALOR_VENDA").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_VENDA").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VALOR_VENDA").ValueType = GetType(String)


                    ' VALOR_VENDA2 is the unit price column actually shown. Its ValueType is
                    ' String, so the cell holds display text, and arithmetic on it needs a
                    ' conversion.
                    .Columns.Add("VALOR_VENDA2", "Unitário")
                    .Columns("VALOR_VENDA2").Visible = True
                    .Columns("VALOR_VENDA2").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("VALOR_VENDA2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_VENDA2").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_VENDA2").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VALOR_VENDA2").ValueType = GetType(String)

                    'Coluna de quantidade editavel
                    oTextBoxColumn.Visible = True
                    ' Header "Qtde" makes this the only visible column configured on a prebuilt
                    ' DataGridViewTextBoxColumn instead of through Columns.Add.
                    oTextBoxColumn.HeaderText = "Qtde"
                    oTextBoxColumn.Name = "QTD_PEDIDO"
                    ' MaxInputLength limits only what the user types, not values set from code.
                    ' With iCasasQtd = 2 the limit is 5 + 2 = 7 characters, so "9999,99" fits,
                    ' while "12345,67" (8 characters) is stopped at the seventh. The separator
                    ' counts as a character.
                    oTextBoxColumn.MaxInputLength = 5 + Almevik.ProPublicas.iCasasQtd
                    ' The MediumBlue forecolour matches VALOR_VENDA2, PER_DESCONTO2 and
                    ' VLR_TOTAL_FINAL. VALOR_TOTAL and VLR_DESCONTO2 keep the default colour.
                    oTextBoxColumn.DefaultCellStyle.ForeColor = Color.MediumBlue
                    oTextBoxColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    oTextBoxColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    'Adiciona a coluna no grid
                    .Columns.Add(oTextBoxColumn)
                    ' SortMode and ValueType are set after the Add by looking the column up by
                    ' name. Either property could equally have been set on oTextBoxColumn before
                    ' adding it.
                    .Columns("QTD_PEDIDO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("QTD_PEDIDO").ValueType = GetType(String)

                    ' VALOR_TOTAL is visible with String ValueType. It sits after the quantity
                    ' column, so the visible order is unit price, quantity, then this value.
                    .Columns.Add("VALOR_TOTAL", "Valor")
                    .Columns("VALOR_TOTAL").Visible = True
                    .Columns("VALOR_TOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_TOTAL").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VALOR_TOTAL").ValueType = GetType(String)

                    ' With an empty header, IDE_PROMO shows only when bCheck is False, the same
                    ' rule as COD_TIPO_PRODUTO.
                    .Columns.Add("IDE_PROMO", "")
                    .Columns("IDE_PROMO").Visible = Not bCheck
                    .Columns("IDE_PROMO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("IDE_PROMO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("IDE_PROMO").ValueType = GetType(String)

                    ' COD_PROMOCAO and FLAG_TABELA are hidden String columns. They carry text per
                    ' row and have no display settings.
                    .Columns.Add("COD_PROMOCAO", "COD_PROMOCAO")
                    .Columns("COD_PROMOCAO").Visible = False
                    .Columns("COD_PROMOCAO").ValueType = GetType(String)

                    .Columns.Add("FLAG_TABELA", "FLAG_TABELA")
                    .Columns("FLAG_TABELA").Visible = False
                    .Columns("FLAG_TABELA").ValueType = GetType(String)

                    ' PER_DESCONTO is hidden and paired with the visible PER_DESCONTO2. The two
                    ' share the "%" header, colour and alignment, and differ only in Visible.
                    .Columns.Add("PER_DESCONTO", "%")
                    .Columns("PER_DESCONTO").Visible = False
                    .Columns("PER_DESCONTO").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("PER_DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("PER_DESCONTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("PER_DESCONTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("PER_DESCONTO").ValueType = GetType(String)

                    ' This is the percentage column actually displayed. It is String-typed like
                    ' the other visible money and percent columns.
                    .Columns.Add("PER_DESCONTO2", "%")
                    .Columns("PER_DESCONTO2").Visible = True
                    .Columns("PER_DESCONTO2").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("PER_DESCONTO2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("PER_DESCONTO2").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("PER_DESCONTO2").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("PER_DESCONTO2").ValueType = GetType(String)


                    ' The same hidden/visible pairing applies to VLR_DESCONTO and VLR_DESCONTO2
                    ' under the "$" header. Neither gets the MediumBlue colour.
                    .Columns.Add("VLR_DESCONTO", "$")
                    .Columns("VLR_DESCONTO").Visible = False
                    .Columns("VLR_DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VLR_DESCONTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VLR_DESCONTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VLR_DESCONTO").ValueType = GetType(String)

                    .Columns.Add("VLR_DESCONTO2", "$")
                    .Columns("VLR_DESCONTO2").Visible = True
                    .Columns("VLR_DESCONTO2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VLR_DESCONTO2").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VLR_DESCONTO2").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VLR_DESCONTO2").ValueType = GetType(String)

                    ' IDE_SEQFIS is a hidden String column.
                    .Columns.Add("IDE_SEQFIS", "IDE_SEQFIS")
                    .Columns("IDE_SEQFIS").Visible = False
                    .Columns("IDE_SEQFIS").ValueType = GetType(String)

                    ' PER_DESC_1 to PER_DESC_3 and VLR_DESC_1 to VLR_DESC_3 are six hidden Decimal
                    ' columns. They hold numeric values per row, alongside the String-typed
                    ' visible discount columns.
                    .Columns.Add("PER_DESC_1", "PER_DESC_1")
                    .Columns("PER_DESC_1").Visible = False
                    .Columns("PER_DESC_1").ValueType = GetType(Decimal)

                    .Columns.Add("PER_DESC_2", "PER_DESC_2")
                    .Columns("PER_DESC_2").Visible = False
                    .Columns("PER_DESC_2").ValueType = GetType(Decimal)

                    .Columns.Add("PER_DESC_3", "PER_DESC_3")
                    .Columns("PER_DESC_3").Visible = False
                    .Columns("PER_DESC_3").ValueType = GetType(Decimal)

                    .Columns.Add("VLR_DESC_1", "VLR_DESC_1")
                    .Columns("VLR_DESC_1").Visible = False
                    .Columns("VLR_DESC_1").ValueType = GetType(Decimal)

                    .Columns.Add("VLR_DESC_2", "VLR_DESC_2")
                    .Columns("VLR_DESC_2").Visible = False
                    .Columns("VLR_DESC_2").ValueType = GetType(Decimal)

                    .Columns.Add("VLR_DESC_3", "VLR_DESC_3")
                    .Columns("VLR_DESC_3").Visible = False
                    .Columns("VLR_DESC_3").ValueType = GetType(Decimal)

                    ' VLR_TOTAL_FINAL, headed "Total", is the last visible column in the sequence.
                    ' Every column added after it is created hidden.
                    .Columns.Add("VLR_TOTAL_FINAL", "Total")
                    .Columns("VLR_TOTAL_FINAL").Visible = True
                    .Columns("VLR_TOTAL_FINAL").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("VLR_TOTAL_FINAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VLR_TOTAL_FINAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VLR_TOTAL_FINAL").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VLR_TOTAL_FINAL").ValueType = GetType(String)

                    ' COD_VENDEDOR and COD_ADMINISTRADOR are hidden String columns.
                    .Columns.Add("COD_VENDEDOR", "COD_VENDEDOR")
                    .Columns("COD_VENDEDOR").Visible = False
                    .Columns("COD_VENDEDOR").ValueType = GetType(String)

                    .Columns.Add("COD_ADMINISTRADOR", "COD_ADMINISTRADOR")
                    .Columns("COD_ADMINISTRADOR").Visible = False
                    .Columns("COD_ADMINISTRADOR").ValueType = GetType(String)

                    ' The header "Subsidiado" differs from the name VLR_REEMBOLSO. Lookups must
                    ' use the name, and the header is seen only if the column is made visible.
                    .Columns.Add("VLR_REEMBOLSO", "Subsidiado")
                    .Columns("VLR_REEMBOLSO").Visible = False
                    .Columns("VLR_REEMBOLSO").ValueType = GetType(Decimal)

                    ' NRO_CFOP and DSC_CFOP are hidden String columns.
                    .Columns.Add("NRO_CFOP", "NRO_CFOP")
                    .Columns("NRO_CFOP").Visible = False
                    .Columns("NRO_CFOP").ValueType = GetType(String)

                    .Columns.Add("DSC_CFOP", "DSC_CFOP")
                    .Columns("DSC_CFOP").Visible = False
                    .Columns("DSC_CFOP").ValueType = GetType(String)

                    ' This run of hidden columns mixes types. VLR_IPI, PER_TRIBUTACAO,
                    ' PER_SITUACAO and the three PER_NACIONAL/ESTADUAL/MUNICIPAL columns are
                    ' Decimal, while the code columns between them are String.
                    .Columns.Add("VLR_IPI", "VLR_IPI")
                    .Columns("VLR_IPI").Visible = False
                    .Columns("VLR_IPI").ValueType = GetType(Decimal)

                    .Columns.Add("PER_TRIBUTACAO", "PER_TRIBUTACAO")
                    .Columns("PER_TRIBUTACAO").Visible = False
                    .Columns("PER_TRIBUTACAO").ValueType = GetType(Decimal)

                    .Columns.Add("COD_SITUACAO", "COD_SITUACAO")
                    .Columns("COD_SITUACAO").Visible = False
                    .Columns("COD_SITUACAO").ValueType = GetType(String)

                    .Columns.Add("PER_SITUACAO", "PER_SITUACAO")
                    .Columns("PER_SITUACAO").Visible = False
                    .Columns("PER_SITUACAO").ValueType = GetType(Decimal)

                    .Columns.Add("DSC_CLASSIFICACAO", "DSC_CLASSIFICACAO")
                    .Columns("DSC_CLASSIFICACAO").Visible = False
                    .Columns("DSC_CLASSIFICACAO").ValueType = GetType(String)

                    .Columns.Add("PER_NACIONAL", "PER_NACIONAL")
                    .Columns("PER_NACIONAL").Visible = False
                    .Columns("PER_NACIONAL").ValueType = GetType(Decimal)

                    .Columns.Add("PER_ESTADUAL", "PER_ESTADUAL")
                    .Columns("PER_ESTADUAL").Visible = False
                    .Columns("PER_ESTADUAL").ValueType = GetType(Decimal)

                    .Columns.Add("PER_MUNICIPAL", "PER_MUNICIPAL")
                    .Columns("PER_MUNICIPAL").Visible = False
                    .Columns("PER_MUNICIPAL").ValueType = GetType(Decimal)

                    .Columns.Add("DSC_FONTE", "DSC_FONTE")
                    .Columns("DSC_FONTE").Visible = False
                    .Columns("DSC_FONTE").ValueType = GetType(String)

                    .Columns.Add("DSC_CHAVE", "DSC_CHAVE")
                    .Columns("DSC_CHAVE").Visible = False
                    .Columns("DSC_CHAVE").ValueType = GetType(String)

                    .Columns.Add("COD_ORIGEM", "COD_ORIGEM")
                    .Columns("COD_ORIGEM").Visible = False
                    .Columns("COD_ORIGEM").ValueType = GetType(String)

                    .Columns.Add("COD_MVA", "COD_MVA")
                    .Columns("COD_MVA").Visible = False
                    .Columns("COD_MVA").ValueType = GetType(String)

                    ' Unlike PER_TRIBUTACAO and the other Decimal percentages, PER_MVA, PER_PIS,
                    ' PER_COFINS and PER_MARGEM are String-typed. Code reading them for
                    ' calculation must parse the text.
                    .Columns.Add("PER_MVA", "PER_MVA")
                    .Columns("PER_MVA").Visible = False
                    .Columns("PER_MVA").ValueType = GetType(String)

                    .Columns.Add("COD_PIS", "COD_PIS")
                    .Columns("COD_PIS").Visible = False
                    .Columns("COD_PIS").ValueType = GetType(String)

                    .Columns.Add("PER_PIS", "PER_PIS")
                    .Columns("PER_PIS").Visible = False
                    .Columns("PER_PIS").ValueType = GetType(String)

                    .Columns.Add("COD_COFINS", "COD_COFINS")
                    .Columns("COD_COFINS").Visible = False
                    .Columns("COD_COFINS").ValueType = GetType(String)

                    .Columns.Add("PER_COFINS", "PER_COFINS")
                    .Columns("PER_COFINS").Visible = False
                    .Columns("PER_COFINS").ValueType = GetType(String)

                    .Columns.Add("DSC_CEST", "DSC_CEST")
                    .Columns("DSC_CEST").Visible = False
                    .Columns("DSC_CEST").ValueType = GetType(String)

                    ' FLAG_KIT, FLAG_MAXIMO and the later FLAG_ columns are hidden String columns.
                    .Columns.Add("FLAG_KIT", "FLAG_KIT")
                    .Columns("FLAG_KIT").Visible = False
                    .Columns("FLAG_KIT").ValueType = GetType(String)

                    .Columns.Add("FLAG_MAXIMO", "FLAG_MAXIMO")
                    .Columns("FLAG_MAXIMO").Visible = False
                    .Columns("FLAG_MAXIMO").ValueType = GetType(String)

                    ' DESCONTO_MAXIMO, PORCENTO_DESCONTO and PER_LIM_DESCONTO_LINHA are hidden
                    ' Decimal columns, interleaved with the String flag columns around them.
                    .Columns.Add("DESCONTO_MAXIMO", "DESCONTO_MAXIMO")
                    .Columns("DESCONTO_MAXIMO").Visible = False
                    .Columns("DESCONTO_MAXIMO").ValueType = GetType(Decimal)

                    .Columns.Add("PORCENTO_DESCONTO", "PORCENTO_DESCONTO")
                    .Columns("PORCENTO_DESCONTO").Visible = False
                    .Columns("PORCENTO_DESCONTO").ValueType = GetType(Decimal)

                    .Columns.Add("FLAG_DESCONTO", "FLAG_DESCONTO")
                    .Columns("FLAG_DESCONTO").Visible = False
                    .Columns("FLAG_DESCONTO").ValueType = GetType(String)

                    .Columns.Add("PER_LIM_DESCONTO_LINHA", "PER_LIM_DESCONTO_LINHA")
                    .Columns("PER_LIM_DESCONTO_LINHA").Visible = False
                    .Columns("PER_LIM_DESCONTO_LINHA").ValueType = GetType(Decimal)

                    .Columns.Add("FLAG_CONTROLE", "FLAG_CONTROLE")
                    .Columns("FLAG_CONTROLE").Visible = False
                    .Columns("FLAG_CONTROLE").ValueType = GetType(String)

                    .Columns.Add("COD_MS", "COD_MS")
                    .Columns("COD_MS").Visible = False
                    .Columns("COD_MS").ValueType = GetType(String)

                    .Columns.Add("COD_RECEITUARIO", "COD_RECEITUARIO")
                    .Columns("COD_RECEITUARIO").Visible = False
                    .Columns("COD_RECEITUARIO").ValueType = GetType(String)

                    .Columns.Add("COD_LINHA_PRODUTO", "COD_LINHA_PRODUTO")
                    .Columns("COD_LINHA_PRODUTO").Visible = False
                    .Columns("COD_LINHA_PRODUTO").ValueType = GetType(String)

                    ' The four CURVA_ columns are hidden and String-typed.
                    .Columns.Add("CURVA_ABCQ", "CURVA_ABCQ")
                    .Columns("CURVA_ABCQ").Visible = False
                    .Columns("CURVA_ABCQ").ValueType = GetType(String)

                    .Columns.Add("CURVA_ABCV", "CURVA_ABCV")
                    .Columns("CURVA_ABCV").Visible = False
                    .Columns("CURVA_ABCV").ValueType = GetType(String)

                    .Columns.Add("CURVA_RANKQ", "CURVA_RANKQ")
                    .Columns("CURVA_RANKQ").Visible = False
                    .Columns("CURVA_RANKQ").ValueType = GetType(String)

                    .Columns.Add("CURVA_RANKV", "CURVA_RANKV")
                    .Columns("CURVA_RANKV").Visible = False
                    .Columns("CURVA_RANKV").ValueType = GetType(String)

                    .Columns.Add("COD_ENDERECO_PRODUTO", "COD_ENDERECO_PRODUTO")
                    .Columns("COD_ENDERECO_PRODUTO").Visible = False
                    .Columns("COD_ENDERECO_PRODUTO").ValueType = GetType(String)

                    .Columns.Add("PER_MARGEM", "PER_MARGEM")
                    .Columns("PER_MARGEM").Visible = False
                    .Columns("PER_MARGEM").ValueType = GetType(String)

                    ' NRO_TROCA is a hidden String column, alongside DTA_TROCA and COD_LOJA_TROCA
                    ' added further down.
                    .Columns.Add("NRO_TROCA", "NRO_TROCA")
                    .Columns("NRO_TROCA").Visible = False
                    .Columns("NRO_TROCA").ValueType = GetType(String)

                    ' QTD_UTILIZACAO_DIA is typed Decimal, while QTD_APLICACAO right after it is
                    ' String. The two need different handling when filled or read.
                    .Columns.Add("QTD_UTILIZACAO_DIA", "QTD_UTILIZACAO_DIA")
                    .Columns("QTD_UTILIZACAO_DIA").Visible = False
                    .Columns("QTD_UTILIZACAO_DIA").ValueType = GetType(Decimal)

                    .Columns.Add("QTD_APLICACAO", "QTD_APLICACAO")
                    .Columns("QTD_APLICACAO").Visible = False
                    .Columns("QTD_APLICACAO").ValueType = GetType(String)

                    .Columns.Add("COD_VIA_APLICACAO", "COD_VIA_APLICACAO")
                    .Columns("COD_VIA_APLICACAO").Visible = False
                    .Columns("COD_VIA_APLICACAO").ValueType = GetType(String)

                    ' Every DTA_ column in the grid is typed String, so dates are stored as text
                    ' and comparisons on them are textual unless the reading code converts them.
                    .Columns.Add("NRO_LOTE", "NRO_LOTE")
                    .Columns("NRO_LOTE").Visible = False
                    .Columns("NRO_LOTE").ValueType = GetType(String)

                    .Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
                    .Columns("DTA_VENCIMENTO").Visible = False
                    .Columns("DTA_VENCIMENTO").ValueType = GetType(String)

                    .Columns.Add("DTA_FABRICACAO", "DTA_FABRICACAO")
                    .Columns("DTA_FABRICACAO").Visible = False
                    .Columns("DTA_FABRICACAO").ValueType = GetType(String)

                    ' This long run of hidden String columns, from NRO_CRM through IDE_RECEITA,
                    ' holds per-row text with no display settings.
                    .Columns.Add("NRO_CRM", "NRO_CRM")
                    .Columns("NRO_CRM").Visible = False
                    .Columns("NRO_CRM").ValueType = GetType(String)

                    .Columns.Add("DTA_RECEITA", "DTA_RECEITA")
                    .Columns("DTA_RECEITA").Visible = False
                    .Columns("DTA_RECEITA").ValueType = GetType(String)

                    .Columns.Add("COD_CID", "COD_CID")
                    .Columns("COD_CID").Visible = False
                    .Columns("COD_CID").ValueType = GetType(String)

                    .Columns.Add("COD_TIPO_DOCUMENTO", "COD_TIPO_DOCUMENTO")
                    .Columns("COD_TIPO_DOCUMENTO").Visible = False
                    .Columns("COD_TIPO_DOCUMENTO").ValueType = GetType(String)

                    .Columns.Add("COD_ORGAO", "COD_ORGAO")
                    .Columns("COD_ORGAO").Visible = False
                    .Columns("COD_ORGAO").ValueType = GetType(String)

                    .Columns.Add("DSC_PACIENTE", "DSC_PACIENTE")
                    .Columns("DSC_PACIENTE").Visible = False
                    .Columns("DSC_PACIENTE").ValueType = GetType(String)

                    .Columns.Add("NRO_DOCUMENTO", "NRO_DOCUMENTO")
                    .Columns("NRO_DOCUMENTO").Visible = False
                    .Columns("NRO_DOCUMENTO").ValueType = GetType(String)

                    .Columns.Add("COD_UF", "COD_UF")
                    .Columns("COD_UF").Visible = False
                    .Columns("COD_UF").ValueType = GetType(String)

                    .Columns.Add("NRO_IDADE", "NRO_IDADE")
                    .Columns("NRO_IDADE").Visible = False
                    .Columns("NRO_IDADE").ValueType = GetType(String)

                    .Columns.Add("FLG_SEXO", "FLG_SEXO")
                    .Columns("FLG_SEXO").Visible = False
                    .Columns("FLG_SEXO").ValueType = GetType(String)

                    .Columns.Add("FLG_PROLONGADO", "FLG_PROLONGADO")
                    .Columns("FLG_PROLONGADO").Visible = False
                    .Columns("FLG_PROLONGADO").ValueType = GetType(String)

                    .Columns.Add("DSC_COMPRADOR", "DSC_COMPRADOR")
                    .Columns("DSC_COMPRADOR").Visible = False
                    .Columns("DSC_COMPRADOR").ValueType = GetType(String)

                    .Columns.Add("DSC_NOTIFICACAO", "DSC_NOTIFICACAO")
                    .Columns("DSC_NOTIFICACAO").Visible = False
                    .Columns("DSC_NOTIFICACAO").ValueType = GetType(String)

                    .Columns.Add("QTD_RECEITA", "QTD_RECEITA")
                    .Columns("QTD_RECEITA").Visible = False
                    .Columns("QTD_RECEITA").ValueType = GetType(String)

                    .Columns.Add("IDE_RECEITA", "IDE_RECEITA")
                    .Columns("IDE_RECEITA").Visible = False
                    .Columns("IDE_RECEITA").ValueType = GetType(String)

                    ' NRO_CEP through COD_DEPENDENTE are further hidden String columns. Any value
                    ' assigned to them is kept per row.
                    .Columns.Add("NRO_CEP", "NRO_CEP")
                    .Columns("NRO_CEP").Visible = False
                    .Columns("NRO_CEP").ValueType = GetType(String)

                    .Columns.Add("NOME_LOGRADOURO", "NOME_LOGRADOURO")
                    .Columns("NOME_LOGRADOURO").Visible = False
                    .Columns("NOME_LOGRADOURO").ValueType = GetType(String)

                    .Columns.Add("NRO_IMOVEL", "NRO_IMOVEL")
                    .Columns("NRO_IMOVEL").Visible = False
                    .Columns("NRO_IMOVEL").ValueType = GetType(String)

                    .Columns.Add("BAIRRO", "BAIRRO")
                    .Columns("BAIRRO").Visible = False
                    .Columns("BAIRRO").ValueType = GetType(String)

                    .Columns.Add("MUNICIPIO", "MUNICIPIO")
                    .Columns("MUNICIPIO").Visible = False
                    .Columns("MUNICIPIO").ValueType = GetType(String)

                    .Columns.Add("NRO_FONE", "NRO_FONE")
                    .Columns("NRO_FONE").Visible = False
                    .Columns("NRO_FONE").ValueType = GetType(String)

                    .Columns.Add("COD_CLIENTE", "COD_CLIENTE")
                    .Columns("COD_CLIENTE").Visible = False
                    .Columns("COD_CLIENTE").ValueType = GetType(String)

                    .Columns.Add("COD_DEPENDENTE", "COD_DEPENDENTE")
                    .Columns("COD_DEPENDENTE").Visible = False
                    .Columns("COD_DEPENDENTE").ValueType = GetType(String)

                    .Columns.Add("DSC_OBSERVACAO", "DSC_OBSERVACAO")
                    .Columns("DSC_OBSERVACAO").Visible = False
                    .Columns("DSC_OBSERVACAO").ValueType = GetType(String)

                    .Columns.Add("DTA_TROCA", "DTA_TROCA")
                    .Columns("DTA_TROCA").Visible = False
                    .Columns("DTA_TROCA").ValueType = GetType(String)

                    .Columns.Add("COD_LOJA_TROCA", "COD_LOJA_TROCA")
                    .Columns("COD_LOJA_TROCA").Visible = False
                    .Columns("COD_LOJA_TROCA").ValueType = GetType(String)

                    ' COD_ALTERNATIVO through DSC_ENDERECO_PRODUTO are hidden String columns.
                    .Columns.Add("COD_ALTERNATIVO", "COD_ALTERNATIVO")
                    .Columns("COD_ALTERNATIVO").Visible = False
                    .Columns("COD_ALTERNATIVO").ValueType = GetType(String)

                    .Columns.Add("COD_FABRICANTE", "COD_FABRICANTE")
                    .Columns("COD_FABRICANTE").Visible = False
                    .Columns("COD_FABRICANTE").ValueType = GetType(String)

                    .Columns.Add("DSC_FABRICANTE_FANTASIA", "DSC_FABRICANTE_FANTASIA")
                    .Columns("DSC_FABRICANTE_FANTASIA").Visible = False
                    .Columns("DSC_FABRICANTE_FANTASIA").ValueType = GetType(String)

                    .Columns.Add("DSC_ENDERECO_PRODUTO", "DSC_ENDERECO_PRODUTO")
                    .Columns("DSC_ENDERECO_PRODUTO").Visible = False
                    .Columns("DSC_ENDERECO_PRODUTO").ValueType = GetType(String)

                    ' QTD_IMPRIME is a hidden Decimal column.
                    .Columns.Add("QTD_IMPRIME", "QTD_IMPRIME")
                    .Columns("QTD_IMPRIME").Visible = False
                    .Columns("QTD_IMPRIME").ValueType = GetType(Decimal)

                    .Columns.Add("NRO_MOV_LOTE", "NRO_MOV_LOTE")
                    .Columns("NRO_MOV_LOTE").Visible = False
                    .Columns("NRO_MOV_LOTE").ValueType = GetType(String)

                    .Columns.Add("DTA_MOV_LOTE", "DTA_MOV_LOTE")
                    .Columns("DTA_MOV_LOTE").Visible = False
                    .Columns("DTA_MOV_LOTE").ValueType = GetType(String)

                    ' DSC_TECNICO is the hidden column whose header differs most from its name
                    ' ("DESCRIÇÃO TECNICO"). Lookups still go by the name.
                    .Columns.Add("DSC_TECNICO", "DESCRIÇÃO TECNICO")
                    .Columns("DSC_TECNICO").Visible = False
                    .Columns("DSC_TECNICO").ValueType = GetType(String)

                    ' PER_REDUCAO is a hidden Decimal column.
                    .Columns.Add("PER_REDUCAO", "PER_REDUCAO")
                    .Columns("PER_REDUCAO").Visible = False
                    .Columns("PER_REDUCAO").ValueType = GetType(Decimal)

                    ' The _INTEGRACAO columns, DSC_NFE_MENSAGEM and COD_LOJA_REMOTA are hidden
                    ' String columns.
                    .Columns.Add("DSC_OBSERVACAO_INTEGRACAO", "DSC_OBSERVACAO_INTEGRACAO")
                    .Columns("DSC_OBSERVACAO_INTEGRACAO").Visible = False
                    .Columns("DSC_OBSERVACAO_INTEGRACAO").ValueType = GetType(String)

                    .Columns.Add("DSC_NFE_MENSAGEM", "DSC_NFE_MENSAGEM")
                    .Columns("DSC_NFE_MENSAGEM").Visible = False
                    .Columns("DSC_NFE_MENSAGEM").ValueType = GetType(String)

                    .Columns.Add("NRO_CFOP_INTEGRACAO", "NRO_CFOP_INTEGRACAO")
                    .Columns("NRO_CFOP_INTEGRACAO").Visible = False
                    .Columns("NRO_CFOP_INTEGRACAO").ValueType = GetType(String)

                    .Columns.Add("COD_LOJA_REMOTA", "COD_LOJA_REMOTA")
                    .Columns("COD_LOJA_REMOTA").Visible = False
                    .Columns("COD_LOJA_REMOTA").ValueType = GetType(String)


                    ' These three columns are hidden but get the full visible-money styling:
                    ' colour, alignments and NotSortable. Setting Visible = True later would
                    ' display them formatted like VALOR_VENDA2.
                    .Columns.Add("VALOR_SUBSTITUICAO_RETIDA", "VALOR_SUBSTITUICAO_RETIDA")
                    .Columns("VALOR_SUBSTITUICAO_RETIDA").Visible = False
                    .Columns("VALOR_SUBSTITUICAO_RETIDA").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("VALOR_SUBSTITUICAO_RETIDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_SUBSTITUICAO_RETIDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_SUBSTITUICAO_RETIDA").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VALOR_SUBSTITUICAO_RETIDA").ValueType = GetType(String)

                    .Columns.Add("VALOR_ICMS_RETIDA", "VALOR_ICMS_RETIDA")
                    .Columns("VALOR_ICMS_RETIDA").Visible = False
                    .Columns("VALOR_ICMS_RETIDA").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("VALOR_ICMS_RETIDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_ICMS_RETIDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_ICMS_RETIDA").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VALOR_ICMS_RETIDA").ValueType = GetType(String)

                    .Columns.Add("VALOR_ICMS_SUBSTITUTO", "VALOR_ICMS_SUBSTITUTO")
                    .Columns("VALOR_ICMS_SUBSTITUTO").Visible = False
                    .Columns("VALOR_ICMS_SUBSTITUTO").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("VALOR_ICMS_SUBSTITUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_ICMS_SUBSTITUTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_ICMS_SUBSTITUTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VALOR_ICMS_SUBSTITUTO").ValueType = GetType(String)

                    ' The item's surcharge, freight and insurance, which the quote's closing
                    ' (FormAtendimento) adds to the table price; no item row fills them.
                    For Each sColuna As String In {"VLR_ACRESCIMO", "VLR_FRETE", "VLR_SEGURO"}
                        ' Because these are the last Add calls, the three columns hold the final
                        ' indexes of the grid. Adding any column before them would not change
                        ' their names, only their positions.
                        .Columns.Add(sColuna, sColuna)
                        .Columns(sColuna).Visible = False
                    Next

                    ' GridColor is set once, when the columns are created. A later call on a built
                    ' grid skips this line together with the rest of the block.
                    .GridColor = Color.White
                End With
            End If

        Catch ex As Exception
            ' The new Exception keeps only the text "Desenhar", a newline and the original
            ' message, with no inner exception. Callers can tell failures apart only by message,
            ' and the original stack trace is not carried along.
            Throw New Exception("Desenhar" & vbNewLine & ex.Message)
        End Try

    End Sub

End Class
