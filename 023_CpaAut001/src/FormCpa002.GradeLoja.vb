' Sets up and navigates the product grid of this purchase form. Desenhar picks a column layout
' from ProPublicas.bMultiloja, and Desenhar_Loja builds the single-store layout by adding named
' columns in a fixed order; most are hidden, and only the description, stock and demand figures,
' Compra, Unitario, Total and a checkbox are shown. ColunaVisivel moves the current cell: down the
' purchase column with wrap-around, or sideways to another visible column. That movement works by
' column index, so the order in which Desenhar_Loja adds columns decides where the cursor lands.
' Each method catches its own exceptions and shows them in a message box titled with its name.
Imports Almevik

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the grid's current cell and returns True when the first branch runs or the rightward
    ''' search finds a visible column. If the current column's name contains "Compra", the cursor
    ''' goes down one row, or the F8 handler runs when _bNada is set. Otherwise the method looks for
    ''' a visible column to the right in the same row, then falls back to scanning from the left
    ''' edge.
    ''' </summary>
    Private Function ColunaVisivel() As Boolean
        Dim bAchou As Boolean
        Try
            Dim nColCurrent As Integer
            Dim nColDireita As Integer
            Dim nColEsquerda As Integer
            Dim nRowCurrent As Integer
            ' Starts from False so that every path falling through the nested Ifs (no columns,
            ' negative index) returns False.
            ColunaVisivel = False
            nColCurrent = -1
            nRowCurrent = -1
            ' An empty grid skips everything and returns False. If columns exist but no cell is
            ' current, reading CurrentCell throws, and the Catch below shows the error and returns
            ' False.
            If ProdutosDataGridView.ColumnCount > 0 Then
                nColCurrent = ProdutosDataGridView.CurrentCell.ColumnIndex
                nRowCurrent = ProdutosDataGridView.CurrentRow.Index
                If nColCurrent >= 0 Then
                    ' This is a case-sensitive substring test, not an equality test. With the
                    ' Desenhar_Loja layout it matches Compra and also UltimaCompra and
                    ' ValorCompra, so all three take the row-stepping branch.
                    If ProdutosDataGridView.Columns(nColCurrent).Name.IndexOf("Compra") >= 0 Then
                        ' When _bNada is set, the cursor is not moved. Instead the F8 button's
                        ' click handler is invoked directly, with F8Button as sender and empty
                        ' EventArgs, as if the user had clicked it.
                        If Me._bNada Then
                            Call F8Button_Click(Me.F8Button, New System.EventArgs())
                        Else
                            ' Steps down one row in the same column and wraps to the top after the
                            ' last row. With 5 rows, a cursor on row 2 goes to row 3, while a
                            ' cursor on row 4 goes back to row 0.
                            If nRowCurrent < ProdutosDataGridView.RowCount - 1 Then
                                ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(nRowCurrent + 1).Cells(nColCurrent)
                                ProdutosDataGridView.Rows(nRowCurrent + 1).Cells(nColCurrent).Selected = True
                            Else
                                ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(0).Cells(nColCurrent)
                                ProdutosDataGridView.Rows(0).Cells(nColCurrent).Selected = True
                            End If
                        End If
                        ' Returns True whether the F8 handler ran or the cursor moved a row, and
                        ' skips the column search below.
                        ColunaVisivel = True
                        Exit Function
                    End If
                    If nColCurrent >= 0 Then
                        ' tenta encontrar uma coluna visivel a direita
                        nColDireita = ProdutosDataGridView.ColumnCount - 1 - nColCurrent
                        nColEsquerda = nColCurrent - 1
                        If nColDireita > 0 Then
                            ' nCont is an offset from the current column, so the first column
                            ' tested is the nearest one to the right. From Estoque the first test
                            ' is index 3 (EstoqueMinimo), which is visible and is chosen at once.
                            ' From Total (index 9), indexes 10 to 30 are hidden, so the loop stops
                            ' at 31, the "Sel" checkbox column.
                            For nCont = 1 To nColDireita
                                If ProdutosDataGridView.Columns(nCont + nColCurrent).Visible Then
                                    ' The cell is made current first and then marked selected.
                                    ' Assigning CurrentCell on a hidden column would throw, which
                                    ' is why only visible columns are assigned.
                                    ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(nRowCurrent).Cells(nCont + nColCurrent)
                                    ProdutosDataGridView.Rows(nRowCurrent).Cells(nCont + nColCurrent).Selected = True
                                    bAchou = True
                                    Exit For
                                End If
                            Next
                        End If
                        ' se não encontrar a direita procura uma coluna visivel a esquerda
                        If Not bAchou Then
                            ' Runs only when nColEsquerda is at least 1, so a cursor on column 0
                            ' or 1 gets no leftward move. The scan starts at column 0 rather than
                            ' next to the cursor, so it picks the leftmost visible column. From
                            ' index 40 in the Desenhar_Loja layout it lands on Descricao (index
                            ' 0).
                            If nColEsquerda > 0 Then
                                For nCont = 0 To nColEsquerda
                                    If ProdutosDataGridView.Columns(nCont).Visible Then
                                        ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(nRowCurrent).Cells(nCont)
                                        ProdutosDataGridView.Rows(nRowCurrent).Cells(nCont).Selected = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                        ' bAchou is set only inside the rightward loop, and that value is what the
                        ' caller receives.
                        ColunaVisivel = bAchou
                        Exit Function
                    End If
                End If
            End If

        Catch excecao As Exception
            ' Any exception, such as a missing current cell or an out-of-range index, is shown to
            ' the user, and the function reports False instead of propagating the error.
            MessageBox.Show(Me, excecao.Message, "Erro ColunaVisivel",
    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ColunaVisivel = False
        End Try
    End Function

    ''' <summary>
    ''' Builds the grid columns for the mode chosen by the shared ProPublicas.bMultiloja flag. Any
    ''' exception from either builder is caught here as well as inside it.
    ''' </summary>
    Private Sub Desenhar()

        Try
            ' False selects the single-store layout; any other value selects the multi-store
            ' layout.
            If ProPublicas.bMultiloja = False Then
                Call Desenhar_Loja()
            Else
                Call Desenhar_MultiLoja()
            End If

        Catch excecao As Exception
            MessageBox.Show(Me, excecao.Message, "Erro Desenhar",
    MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Adds the single-store column set to ProdutosDataGridView. Each column is looked up by the
    ''' name passed to Columns.Add, so a setting line must come after its Add. The Add order fixes
    ''' each column's index, from Descricao at 0 to qtd_encomenda at 40, which is what ColunaVisivel
    ''' counts on.
    ''' </summary>
    Private Sub Desenhar_Loja()

        ' The selection checkbox column is built before the Try, so an error here is not caught by
        ' this method's handler. FalseValue, TrueValue and ValueType make its cells hold Boolean
        ' values. It is not hidden, so it stays visible after Total.
        Dim chk = New DataGridViewCheckBoxColumn()
        chk.FalseValue = False
        chk.TrueValue = True
        chk.ValueType = GetType(Boolean)
        chk.Name = "Sel"
        chk.HeaderText = ""
        chk.Width = 30

        Try
            With Me.ProdutosDataGridView
                'configuração geral
                .Font = Me._oFont
                'COMPRA
                .Columns.Add("Descricao", "Descrição")
                ' Descricao gets index 0. It is the column ColunaVisivel's leftward scan reaches
                ' first.
                .Columns("Descricao").Width = 200
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("Descricao").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Pendente", "Pendente")
                .Columns("Pendente").Width = 70
                .Columns("Pendente").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' A Decimal ValueType makes the grid parse edited text as a number and compare
                ' cells numerically. The same type is used on most of the quantity and value
                ' columns below.
                .Columns("Pendente").ValueType = GetType(Decimal)
                .Columns("Pendente").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Estoque", "Estoque")
                .Columns("Estoque").Width = 60
                .Columns("Estoque").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Estoque").ValueType = GetType(Decimal)
                .Columns("Estoque").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("EstoqueMinimo", "Minimo")
                .Columns("EstoqueMinimo").Width = 55
                .Columns("EstoqueMinimo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EstoqueMinimo").ValueType = GetType(Decimal)
                .Columns("EstoqueMinimo").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("DemandaInformada", "Informada")
                .Columns("DemandaInformada").Width = 70
                .Columns("DemandaInformada").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DemandaInformada").ValueType = GetType(Decimal)
                .Columns("DemandaInformada").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("DemandaCalculada", "Calculada")
                .Columns("DemandaCalculada").Width = 70
                .Columns("DemandaCalculada").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DemandaCalculada").ValueType = GetType(Decimal)
                .Columns("DemandaCalculada").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Atendido", "Atendido")
                .Columns("Atendido").Width = 60
                .Columns("Atendido").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Atendido").ValueType = GetType(Decimal)
                ' Atendido sits hidden at index 6, between the visible demand columns and Compra.
                ' A rightward search starting from DemandaCalculada (5) therefore skips it and
                ' lands on Compra (7).
                .Columns("Atendido").Visible = False
                .Columns("Atendido").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Compra", "Compra")
                .Columns("Compra").Width = 60
                .Columns("Compra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Compra").ValueType = GetType(Decimal)
                .Columns("Compra").DefaultCellStyle.Font = Me._oFont
                ' Compra (index 7) is the column ColunaVisivel steps down row by row.
                .Columns("Compra").Visible = True
                'FINAL COMPRA
                .Columns.Add("Unitario", "Unitário")
                ' Unitario (8) and Total (9) are the last visible columns before the run of hidden
                ' ones that begins with Embalagem.
                .Columns("Unitario").Width = 60
                .Columns("Unitario").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Unitario").ValueType = GetType(Decimal)
                .Columns("Unitario").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Total", "Total")
                .Columns("Total").Width = 80
                .Columns("Total").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Total").ValueType = GetType(Decimal)
                .Columns("Total").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Embalagem", "Embalagem")
                .Columns("Embalagem").Width = 80
                .Columns("Embalagem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' From Embalagem (index 10) through PMU (index 30), every column is hidden. They
                ' hold data for the rows but cannot receive the cursor.
                .Columns("Embalagem").Visible = False
                .Columns("Embalagem").ValueType = GetType(Decimal)
                .Columns("Embalagem").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Sugestao", "Sugestão")
                .Columns("Sugestao").Width = 80
                .Columns("Sugestao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Sugestao").Visible = False
                .Columns("Sugestao").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Linha", "Linha")
                .Columns("Linha").Width = 80
                .Columns("Linha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Linha").Visible = False
                .Columns("Linha").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Fabricante", "Fabricante")
                .Columns("Fabricante").Width = 80
                .Columns("Fabricante").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Fabricante").Visible = False
                .Columns("Fabricante").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Tributacao", "Tributacao")
                .Columns("Tributacao").Width = 80
                .Columns("Tributacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Tributacao").Visible = False
                .Columns("Tributacao").ValueType = GetType(Decimal)
                .Columns("Tributacao").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Margem", "Margem")
                .Columns("Margem").Width = 80
                .Columns("Margem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Margem").Visible = False
                .Columns("Margem").ValueType = GetType(Decimal)
                .Columns("Margem").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Atributo1", "Atributo1")
                .Columns("Atributo1").Width = 80
                .Columns("Atributo1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Atributo1").Visible = False
                .Columns("Atributo1").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("Atributo2", "Atributo2")
                .Columns("Atributo2").Width = 80
                .Columns("Atributo2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Atributo2").Visible = False
                .Columns("Atributo2").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("AbcQtd", "ABC")
                .Columns("AbcQtd").Width = 80
                .Columns("AbcQtd").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("AbcQtd").Visible = False
                .Columns("AbcQtd").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("AbcValor", "ABC")
                ' AbcQtd and AbcValor share the header text "ABC", so only their names tell them
                ' apart.
                .Columns("AbcValor").Width = 80
                .Columns("AbcValor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("AbcValor").Visible = False
                .Columns("AbcValor").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("RankingQtd", "Raking")
                .Columns("RankingQtd").Width = 80
                .Columns("RankingQtd").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("RankingQtd").Visible = False
                .Columns("RankingQtd").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("RankingValor", "Ranking")
                .Columns("RankingValor").Width = 80
                .Columns("RankingValor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("RankingValor").Visible = False
                .Columns("RankingValor").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("UltimaCompra", "Ultima Compra")
                .Columns("UltimaCompra").Width = 80
                .Columns("UltimaCompra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("UltimaCompra").Visible = False
                .Columns("UltimaCompra").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("UltimaVenda", "UltimaVenda")
                .Columns("UltimaVenda").Width = 80
                .Columns("UltimaVenda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("UltimaVenda").Visible = False
                .Columns("UltimaVenda").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("ValorCompra", "Vlr Compra")
                .Columns("ValorCompra").Width = 80
                .Columns("ValorCompra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ValorCompra").Visible = False
                .Columns("ValorCompra").ValueType = GetType(Decimal)
                .Columns("ValorCompra").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("ValorVenda", "Vlr Venda")
                .Columns("ValorVenda").Width = 80
                .Columns("ValorVenda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ValorVenda").Visible = False
                .Columns("ValorVenda").ValueType = GetType(Decimal)
                .Columns("ValorVenda").DefaultCellStyle.Font = Me._oFont
                ' TRIBUTADO, CODIGO, SEQ and FALTAS are added without a ValueType, so their cells
                ' accept values of any type.
                .Columns.Add("TRIBUTADO", "TRIBUTADO")
                .Columns("TRIBUTADO").Width = 80
                .Columns("TRIBUTADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TRIBUTADO").Visible = False
                .Columns("TRIBUTADO").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("CODIGO", "CODIGO")
                .Columns("CODIGO").Width = 80
                .Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODIGO").Visible = False
                .Columns("CODIGO").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("SEQ", "SEQ")
                .Columns("SEQ").Width = 80
                .Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("SEQ").Visible = False
                .Columns("SEQ").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("FALTAS", "FALTAS")
                .Columns("FALTAS").Width = 80
                .Columns("FALTAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("FALTAS").Visible = False
                .Columns("FALTAS").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("PMU", "PMU")
                .Columns("PMU").Width = 70
                .Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMU").ValueType = GetType(Decimal)
                .Columns("PMU").DefaultCellStyle.Font = Me._oFont
                ' PMU is the last column before the checkbox. The checkbox added next takes index
                ' 31.
                .Columns("PMU").Visible = False

                'Adiciona um checkbox columns
                .Columns.Add(chk)
                ' CalcSug and the columns after it are all hidden. This leaves "Sel" as the only
                ' visible column to the right of Total.
                .Columns.Add("CalcSug", "CalcSug")
                .Columns("CalcSug").Width = 70
                .Columns("CalcSug").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CalcSug").ValueType = GetType(Decimal)
                .Columns("CalcSug").DefaultCellStyle.Font = Me._oFont
                .Columns("CalcSug").Visible = False
                .Columns.Add("DemandaInformadadia", "Dem. Info.")
                .Columns("DemandaInformadadia").Width = 70
                .Columns("DemandaInformadadia").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DemandaInformadadia").ValueType = GetType(Decimal)
                .Columns("DemandaInformadadia").DefaultCellStyle.Font = Me._oFont
                .Columns("DemandaInformadadia").Visible = False
                .Columns.Add("DemandaCalculadadia", "Dem. Calc.")
                .Columns("DemandaCalculadadia").Width = 70
                .Columns("DemandaCalculadadia").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DemandaCalculadadia").ValueType = GetType(Decimal)
                .Columns("DemandaCalculadadia").DefaultCellStyle.Font = Me._oFont
                .Columns("DemandaCalculadadia").Visible = False
                ' dias is the one column typed Integer, so user input with a fractional part fails
                ' to parse here.
                .Columns.Add("dias", "Dias")
                .Columns("dias").Width = 70
                .Columns("dias").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("dias").ValueType = GetType(Integer)
                .Columns("dias").DefaultCellStyle.Font = Me._oFont
                .Columns("dias").Visible = False
                .Columns.Add("QTAESTOQUEMINIMO", "QTAESTOQUEMINIMO")
                .Columns("QTAESTOQUEMINIMO").Width = 70
                .Columns("QTAESTOQUEMINIMO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTAESTOQUEMINIMO").ValueType = GetType(Decimal)
                .Columns("QTAESTOQUEMINIMO").DefaultCellStyle.Font = Me._oFont
                .Columns("QTAESTOQUEMINIMO").Visible = False
                .Columns.Add("orcamento", "orcamento")
                .Columns("orcamento").Width = 80
                .Columns("orcamento").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("orcamento").Visible = False
                .Columns("orcamento").ValueType = GetType(Decimal)
                .Columns("orcamento").DefaultCellStyle.Font = Me._oFont
                .Columns.Add("venda", "venda")
                .Columns("venda").Width = 80
                .Columns("venda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("venda").Visible = False
                .Columns("venda").ValueType = GetType(Decimal)
                .Columns("venda").DefaultCellStyle.Font = Me._oFont
                ' 19-09-2020
                .Columns.Add("cod_unidade", "UnidadeProduto")
                ' cod_unidade is added without a ValueType, unlike the quantity column that
                ' follows.
                .Columns("cod_unidade").Width = 80
                .Columns("cod_unidade").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("cod_unidade").Visible = False
                .Columns("cod_unidade").DefaultCellStyle.Font = Me._oFont
                ' 20-10-2020
                .Columns.Add("qtd_encomenda", "QtdEncomenda")
                ' qtd_encomenda is the last column added (index 40), which brings ColumnCount to
                ' 41 for ColunaVisivel's arithmetic.
                .Columns("qtd_encomenda").Width = 80
                .Columns("qtd_encomenda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("qtd_encomenda").Visible = False
                ' 23-10-2020
                .Columns("qtd_encomenda").ValueType = GetType(Decimal)
                .Columns("qtd_encomenda").DefaultCellStyle.Font = Me._oFont
            End With
        Catch excecao As Exception
            ' An exception partway through leaves in place the columns already added. The grid is
            ' then left with a partial layout, and the only sign of it is this message.
            MessageBox.Show(Me, excecao.Message, "Erro Desenhar_Loja",
    MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

End Class
