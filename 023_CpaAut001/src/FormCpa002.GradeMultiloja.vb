' Lays out this form's product grid for a purchase spread over several selected stores. It adds
' columns to the visible DataGridView and matching columns to a DataTable kept in the form field
' _dtGrid, in three groups: a fixed block of product columns, then one repeated block for each
' store code in _arrCodLoja, then closing total and selection columns. Each store-specific column
' is named by appending the store code to a base name, so other code in the form reaches a store's
' values with names such as "Compra" & code. The routine reads the form fields _arrCodLoja,
' _arrDscLoja and _oFont, which must be filled before it runs, and reports success through its
' Boolean result.
Imports Conexao.SQLServer
Imports FormCom001.Module1
Imports System.Data.SqlClient
Imports ZenreRa.Excel


Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when all columns were built and False when no store was chosen or any step
    ''' threw. For example, with two store codes the grid gets 8 + 31×2 + 4 = 74 columns, of which 5
    ''' + 4×2 = 13 are visible, and _dtGrid gets 8 + 32×2 + 5 = 77 columns. Grid columns are
    ''' appended to whatever the grid already holds, because nothing here clears it, while _dtGrid
    ''' is replaced on every call that passes the store check.
    ''' </summary>
    Private Function Desenhar_MultiLoja() As Boolean

        ' The selection checkbox column is built before the Try but added only after the total
        ' columns, so it always sits at the far right of the grid; its TrueValue and FalseValue
        ' make the cell hold Boolean values.
        Dim TC4 As New DataGridViewCheckBoxColumn    'seleção
        TC4.FalseValue = False
        TC4.TrueValue = True
        TC4.Name = "Sel"
        TC4.HeaderText = ""
        TC4.Width = 30

        ' Assigning to the function name sets the default result. Each failing path leaves through
        ' an explicit Return False, so reaching End Function keeps True.
        Desenhar_MultiLoja = True

        Try

            ' An empty store list returns False without touching the grid or _dtGrid. If
            ' _arrCodLoja is Nothing, reading Count throws, and the Catch below turns that into
            ' the error message and a False result.
            If _arrCodLoja.Count > 0 Then 'se escolheu lojas

                ' A new table replaces any previous one, so its columns always match the current
                ' store list; no rows are added to it here.
                _dtGrid = New DataTable

                With Me.ProdutosDataGridView
                    ' The font is set on the grid as a whole and again on each column's default
                    ' cell style below.
                    .Font = _oFont
                    ' The header row height follows its content, which matters because headers
                    ' such as the store descriptions used for the purchase columns vary in length.
                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                    ' Each grid column is paired with a DataTable column added right after it. The
                    ' table columns are created with a name only, so they are String columns and
                    ' hold text even where the matching grid column declares Decimal, Integer or
                    ' Boolean as its ValueType.
                    .Columns.Add("CODIGO", "CODIGO")
                    .Columns("CODIGO").Width = 100
                    .Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("CODIGO").Visible = True
                    .Columns("CODIGO").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("CODIGO")


                    ' The grid column is "Descricao" while the table column is "DESCRICAO"; any
                    ' code that maps one to the other by name has to allow for this difference in
                    ' case.
                    .Columns.Add("Descricao", "Descrição")
                    .Columns("Descricao").Width = 200
                    .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("Descricao").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("DESCRICAO")


                    ' Linha, Fabricante, Atributo1, Atributo2 and SEQ are hidden grid columns that
                    ' carry row data without showing it. None of them declares a ValueType.
                    .Columns.Add("Linha", "Linha")
                    .Columns("Linha").Width = 80
                    .Columns("Linha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("Linha").Visible = False
                    .Columns("Linha").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("Linha")

                    .Columns.Add("Fabricante", "Fabricante")
                    .Columns("Fabricante").Width = 80
                    .Columns("Fabricante").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("Fabricante").Visible = False
                    .Columns("Fabricante").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("Fabricante")

                    .Columns.Add("Atributo1", "Atributo1")
                    .Columns("Atributo1").Width = 80
                    .Columns("Atributo1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("Atributo1").Visible = False
                    .Columns("Atributo1").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("Atributo1")

                    .Columns.Add("Atributo2", "Atributo2")
                    .Columns("Atributo2").Width = 80
                    .Columns("Atributo2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("Atributo2").Visible = False
                    .Columns("Atributo2").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("Atributo2")

                    .Columns.Add("SEQ", "SEQ")
                    .Columns("SEQ").Width = 80
                    .Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("SEQ").Visible = False
                    .Columns("SEQ").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("SEQ")

                    ' "dias" is the only fixed column typed Integer, and it starts hidden.
                    .Columns.Add("dias", "Dias")
                    .Columns("dias").Width = 70
                    .Columns("dias").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("dias").ValueType = GetType(Integer)
                    .Columns("dias").DefaultCellStyle.Font = _oFont
                    .Columns("dias").Visible = False
                    _dtGrid.Columns.Add("dias")

                    'Loop Loja
                    For I1 = 0 To _arrCodLoja.Count - 1

                        ' For each store index I1, the loop adds 31 grid columns and 32 table
                        ' columns whose names end in the store code; with code "3", for example,
                        ' the stock column is "Estoque3". Store codes must be distinct, because a
                        ' repeated code adds a second column such as "Estoque3" to the DataTable,
                        ' which throws DuplicateNameException and ends in the Catch with only part
                        ' of the columns added.
                        .Columns.Add("Pendente" & _arrCodLoja(I1), "Pendente")
                        .Columns("Pendente" & _arrCodLoja(I1)).Width = 60
                        .Columns("Pendente" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Pendente" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        ' In each store block only Estoque, Unitario, Compra and Total start
                        ' visible. The other 27 grid columns of the block are hidden and hold
                        ' values for the rest of the form's code.
                        .Columns("Pendente" & _arrCodLoja(I1)).Visible = False
                        .Columns("Pendente" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Pendente" & _arrCodLoja(I1))

                        ' Headers such as "Estoque" repeat for every store, so code must address
                        ' these columns by Name with the store suffix and not by HeaderText.
                        .Columns.Add("Estoque" & _arrCodLoja(I1), "Estoque")
                        .Columns("Estoque" & _arrCodLoja(I1)).Width = 70
                        .Columns("Estoque" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Estoque" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Estoque" & _arrCodLoja(I1)).Visible = True
                        .Columns("Estoque" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Estoque" & _arrCodLoja(I1))

                        .Columns.Add("Minimo" & _arrCodLoja(I1), "Minimo")
                        .Columns("Minimo" & _arrCodLoja(I1)).Width = 70
                        .Columns("Minimo" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Minimo" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Minimo" & _arrCodLoja(I1)).Visible = False
                        .Columns("Minimo" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Minimo" & _arrCodLoja(I1))

                        .Columns.Add("Informada" & _arrCodLoja(I1), "Suges. Info.")
                        .Columns("Informada" & _arrCodLoja(I1)).Width = 90
                        .Columns("Informada" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Informada" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Informada" & _arrCodLoja(I1)).Visible = False
                        .Columns("Informada" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Informada" & _arrCodLoja(I1))

                        .Columns.Add("Calculada" & _arrCodLoja(I1), "Suges. Calc.")
                        .Columns("Calculada" & _arrCodLoja(I1)).Width = 90
                        .Columns("Calculada" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Calculada" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Calculada" & _arrCodLoja(I1)).Visible = False
                        .Columns("Calculada" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Calculada" & _arrCodLoja(I1))

                        .Columns.Add("Atendido" & _arrCodLoja(I1), "Atendido")
                        .Columns("Atendido" & _arrCodLoja(I1)).Width = 60
                        .Columns("Atendido" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Atendido" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Atendido" & _arrCodLoja(I1)).Visible = False
                        .Columns("Atendido" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Atendido" & _arrCodLoja(I1))

                        .Columns.Add("Unitario" & _arrCodLoja(I1), "Unitario")
                        .Columns("Unitario" & _arrCodLoja(I1)).Width = 60
                        .Columns("Unitario" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Unitario" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Unitario" & _arrCodLoja(I1)).Visible = True
                        .Columns("Unitario" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Unitario" & _arrCodLoja(I1))

                        ' The purchase column's header is _arrDscLoja(I1), the description at the
                        ' same index as the code. _arrDscLoja must therefore have an entry for
                        ' every index of _arrCodLoja; a shorter list throws an index error here,
                        ' which the Catch reports. This header is also the only one in the block
                        ' that names the store.
                        .Columns.Add("Compra" & _arrCodLoja(I1), _arrDscLoja(I1))
                        .Columns("Compra" & _arrCodLoja(I1)).Width = 80
                        .Columns("Compra" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Compra" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Compra" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        .Columns("Compra" & _arrCodLoja(I1)).Visible = True
                        _dtGrid.Columns.Add("Compra" & _arrCodLoja(I1))

                        .Columns.Add("Total" & _arrCodLoja(I1), "Total")
                        .Columns("Total" & _arrCodLoja(I1)).Width = 70
                        .Columns("Total" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Total" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Total" & _arrCodLoja(I1)).Visible = True
                        .Columns("Total" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Total" & _arrCodLoja(I1))

                        .Columns.Add("Embalagem" & _arrCodLoja(I1), "Embalagem")
                        .Columns("Embalagem" & _arrCodLoja(I1)).Width = 80
                        .Columns("Embalagem" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Embalagem" & _arrCodLoja(I1)).Visible = False
                        .Columns("Embalagem" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Embalagem" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Embalagem" & _arrCodLoja(I1))

                        .Columns.Add("Sugestao" & _arrCodLoja(I1), "Sugestão")
                        .Columns("Sugestao" & _arrCodLoja(I1)).Width = 80
                        .Columns("Sugestao" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Sugestao" & _arrCodLoja(I1)).Visible = False
                        .Columns("Sugestao" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Sugestao" & _arrCodLoja(I1))

                        .Columns.Add("Tributacao" & _arrCodLoja(I1), "Tributacao")
                        .Columns("Tributacao" & _arrCodLoja(I1)).Width = 80
                        .Columns("Tributacao" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Tributacao" & _arrCodLoja(I1)).Visible = False
                        .Columns("Tributacao" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Tributacao" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Tributacao" & _arrCodLoja(I1))

                        .Columns.Add("Margem" & _arrCodLoja(I1), "Margem")
                        .Columns("Margem" & _arrCodLoja(I1)).Width = 80
                        .Columns("Margem" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Margem" & _arrCodLoja(I1)).Visible = False
                        .Columns("Margem" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("Margem" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Margem" & _arrCodLoja(I1))

                        ' AbcQtd and AbcValor share the header "ABC", and RankQtd and RankValor
                        ' have near-identical headers, so only the Name tells each pair apart.
                        ' These columns, like Sugestao, the two date columns and TRIBUTADO and
                        ' FALTAS, declare no ValueType.
                        .Columns.Add("AbcQtd" & _arrCodLoja(I1), "ABC")
                        .Columns("AbcQtd" & _arrCodLoja(I1)).Width = 80
                        .Columns("AbcQtd" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("AbcQtd" & _arrCodLoja(I1)).Visible = False
                        .Columns("AbcQtd" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("AbcQtd" & _arrCodLoja(I1))

                        .Columns.Add("AbcValor" & _arrCodLoja(I1), "ABC")
                        .Columns("AbcValor" & _arrCodLoja(I1)).Width = 80
                        .Columns("AbcValor" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("AbcValor" & _arrCodLoja(I1)).Visible = False
                        .Columns("AbcValor" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("AbcValor" & _arrCodLoja(I1))

                        .Columns.Add("RankQtd" & _arrCodLoja(I1), "Raking")
                        .Columns("RankQtd" & _arrCodLoja(I1)).Width = 80
                        .Columns("RankQtd" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("RankQtd" & _arrCodLoja(I1)).Visible = False
                        .Columns("RankQtd" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("RankQtd" & _arrCodLoja(I1))

                        .Columns.Add("RankValor" & _arrCodLoja(I1), "Ranking")
                        .Columns("RankValor" & _arrCodLoja(I1)).Width = 80
                        .Columns("RankValor" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("RankValor" & _arrCodLoja(I1)).Visible = False
                        .Columns("RankValor" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("RankValor" & _arrCodLoja(I1))

                        .Columns.Add("DTCompra" & _arrCodLoja(I1), "Ultima Compra")
                        .Columns("DTCompra" & _arrCodLoja(I1)).Width = 80
                        .Columns("DTCompra" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("DTCompra" & _arrCodLoja(I1)).Visible = False
                        .Columns("DTCompra" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("DTCompra" & _arrCodLoja(I1))

                        .Columns.Add("DTVenda" & _arrCodLoja(I1), "UltimaVenda")
                        .Columns("DTVenda" & _arrCodLoja(I1)).Width = 80
                        .Columns("DTVenda" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("DTVenda" & _arrCodLoja(I1)).Visible = False
                        .Columns("DTVenda" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("DTVenda" & _arrCodLoja(I1))

                        .Columns.Add("VCompra" & _arrCodLoja(I1), "Vlr Compra")
                        .Columns("VCompra" & _arrCodLoja(I1)).Width = 80
                        .Columns("VCompra" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("VCompra" & _arrCodLoja(I1)).Visible = False
                        .Columns("VCompra" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("VCompra" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("VCompra" & _arrCodLoja(I1))

                        .Columns.Add("VVenda" & _arrCodLoja(I1), "Vlr Venda")
                        .Columns("VVenda" & _arrCodLoja(I1)).Width = 80
                        .Columns("VVenda" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("VVenda" & _arrCodLoja(I1)).Visible = False
                        .Columns("VVenda" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("VVenda" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("VVenda" & _arrCodLoja(I1))

                        .Columns.Add("TRIBUTADO" & _arrCodLoja(I1), "TRIBUTADO")
                        .Columns("TRIBUTADO" & _arrCodLoja(I1)).Width = 80
                        .Columns("TRIBUTADO" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("TRIBUTADO" & _arrCodLoja(I1)).Visible = False
                        .Columns("TRIBUTADO" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("TRIBUTADO" & _arrCodLoja(I1))

                        .Columns.Add("FALTAS" & _arrCodLoja(I1), "FALTAS")
                        .Columns("FALTAS" & _arrCodLoja(I1)).Width = 80
                        .Columns("FALTAS" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("FALTAS" & _arrCodLoja(I1)).Visible = False
                        .Columns("FALTAS" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("FALTAS" & _arrCodLoja(I1))

                        ' Existe is the only per-store grid column typed Boolean; its partner in
                        ' _dtGrid is still a String column.
                        .Columns.Add("Existe" & _arrCodLoja(I1), "Existe")
                        .Columns("Existe" & _arrCodLoja(I1)).Width = 80
                        .Columns("Existe" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Existe" & _arrCodLoja(I1)).Visible = False
                        .Columns("Existe" & _arrCodLoja(I1)).ValueType = GetType(Boolean)
                        .Columns("Existe" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Existe" & _arrCodLoja(I1))

                        .Columns.Add("CalcSug" & _arrCodLoja(I1), "CalcSug")
                        .Columns("CalcSug" & _arrCodLoja(I1)).Width = 70
                        .Columns("CalcSug" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("CalcSug" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("CalcSug" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        .Columns("CalcSug" & _arrCodLoja(I1)).Visible = False
                        _dtGrid.Columns.Add("CalcSug" & _arrCodLoja(I1))

                        ' These two names place "dia" after the store code, as in "Informada3dia",
                        ' which keeps them distinct from "Informada3" and "Calculada3" of the same
                        ' store.
                        .Columns.Add("Informada" & _arrCodLoja(I1) & "dia", "Dem. Info.")
                        .Columns("Informada" & _arrCodLoja(I1) & "dia").Width = 70
                        .Columns("Informada" & _arrCodLoja(I1) & "dia").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Informada" & _arrCodLoja(I1) & "dia").ValueType = GetType(Decimal)
                        .Columns("Informada" & _arrCodLoja(I1) & "dia").Visible = False
                        .Columns("Informada" & _arrCodLoja(I1) & "dia").DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Informada" & _arrCodLoja(I1) & "dia")

                        .Columns.Add("Calculada" & _arrCodLoja(I1) & "dia", "Dem. Calc.")
                        .Columns("Calculada" & _arrCodLoja(I1) & "dia").Width = 70
                        .Columns("Calculada" & _arrCodLoja(I1) & "dia").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("Calculada" & _arrCodLoja(I1) & "dia").ValueType = GetType(Decimal)
                        .Columns("Calculada" & _arrCodLoja(I1) & "dia").Visible = False
                        .Columns("Calculada" & _arrCodLoja(I1) & "dia").DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("Calculada" & _arrCodLoja(I1) & "dia")

                        .Columns.Add("QTAESTOQUEMINIMO" & _arrCodLoja(I1), "QTAESTOQUEMINIMO")
                        .Columns("QTAESTOQUEMINIMO" & _arrCodLoja(I1)).Width = 70
                        .Columns("QTAESTOQUEMINIMO" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("QTAESTOQUEMINIMO" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("QTAESTOQUEMINIMO" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        .Columns("QTAESTOQUEMINIMO" & _arrCodLoja(I1)).Visible = False
                        _dtGrid.Columns.Add("QTAESTOQUEMINIMO" & _arrCodLoja(I1))
                        ' SugAux exists only in _dtGrid and has no grid column. From this point
                        ' on, column positions in the table and the grid drift apart by one for
                        ' each store, so matching the two must go by name and not by index.
                        _dtGrid.Columns.Add("SugAux" & _arrCodLoja(I1))

                        'TOTAIS

                        .Columns.Add("orcamento" & _arrCodLoja(I1), "orcamento")
                        ' The per-store totals group, orcamento, venda and qtd_encomenda, is made
                        ' up of hidden Decimal grid columns.
                        .Columns("orcamento" & _arrCodLoja(I1)).Width = 80
                        .Columns("orcamento" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("orcamento" & _arrCodLoja(I1)).Visible = False
                        .Columns("orcamento" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("orcamento" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("orcamento" & _arrCodLoja(I1))

                        ' The per-store name, for example "venda3", differs from the table-only
                        ' "VENDA" added after the loop only by the suffix and by its case.
                        .Columns.Add("venda" & _arrCodLoja(I1), "venda")
                        .Columns("venda" & _arrCodLoja(I1)).Width = 80
                        .Columns("venda" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("venda" & _arrCodLoja(I1)).Visible = False
                        .Columns("venda" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("venda" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("venda" & _arrCodLoja(I1))


                        .Columns.Add("qtd_encomenda" & _arrCodLoja(I1), "QtdEncomenda")
                        .Columns("qtd_encomenda" & _arrCodLoja(I1)).Width = 80
                        .Columns("qtd_encomenda" & _arrCodLoja(I1)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                        .Columns("qtd_encomenda" & _arrCodLoja(I1)).Visible = False
                        .Columns("qtd_encomenda" & _arrCodLoja(I1)).ValueType = GetType(Decimal)
                        .Columns("qtd_encomenda" & _arrCodLoja(I1)).DefaultCellStyle.Font = _oFont
                        _dtGrid.Columns.Add("qtd_encomenda" & _arrCodLoja(I1))


                    Next


                    ' After the loop come two visible Decimal total columns shared by all stores.
                    ' They always follow the last store block.
                    .Columns.Add("QTDTOTAL", "Qtd. Total")
                    .Columns("QTDTOTAL").Width = 100
                    .Columns("QTDTOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("QTDTOTAL").ValueType = GetType(Decimal)
                    .Columns("QTDTOTAL").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("QTDTOTAL")

                    .Columns.Add("VALORTOTAL", "Valor Total")
                    .Columns("VALORTOTAL").Width = 100
                    .Columns("VALORTOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALORTOTAL").ValueType = GetType(Decimal)
                    .Columns("VALORTOTAL").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("VALORTOTAL")

                    ' cod_unidade is a hidden text column that carries the product's unit code.
                    .Columns.Add("cod_unidade", "UnidadeProduto")
                    .Columns("cod_unidade").Width = 80
                    .Columns("cod_unidade").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("cod_unidade").Visible = False
                    .Columns("cod_unidade").DefaultCellStyle.Font = _oFont
                    _dtGrid.Columns.Add("cod_unidade")

                    ' The checkbox column is named "Sel" in the grid but "SEL" in the table, the
                    ' same name with different case.
                    .Columns.Add(TC4)   'seleção
                    _dtGrid.Columns.Add("SEL")

                    ' VENDA is added only to the table, so the table finishes with one more
                    ' trailing column than the grid, on top of the per-store SugAux columns.
                    _dtGrid.Columns.Add("VENDA")

                End With

            Else
                ' This is the only path that returns False without an exception, reached when no
                ' store was chosen.
                Return False
            End If

        Catch ex As Exception
            ' Any exception from building the columns is shown to the user with the form as owner.
            ' Nothing is rolled back, so the columns already added stay in the grid and in
            ' _dtGrid.
            MessageBox.Show(Me, ex.Message, "Erro Desenhar_Multiloja", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The False result lets the caller know the layout is incomplete.
            Return False
        End Try

    End Function


End Class
