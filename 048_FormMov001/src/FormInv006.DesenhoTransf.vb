' Lays out the columns of ProdMovDataGridView in one of two fixed shapes. DesNormal builds a
' product grid with quantity, purchase price, discount and batch columns. DesTrans builds a wider
' grid with ordered, served and received quantities, two location columns, an order date and a
' sequence. Both methods empty the column collection before adding their own columns, so whichever
' runs last decides the layout. Both read the shared header font FonteCab and report any failure
' in a message box instead of rethrowing.
Imports System.Data.OleDb
Imports Conexao.Conexao
Imports ClassNota.ClassNota


Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds thirteen columns, of which six stay visible: Codigo, Descricao, Qtde, Compra, Desc
    ''' and LOTE. Their widths add up to 120+280+100+100+100+70 = 770 pixels.
    ''' </summary>
    Private Sub DesNormal()
        ' The shared font is read once before the Try and applied only to the column headers, so
        ' the cell font is left as it was.
        Dim FonteCabeca As Font = FonteCab
        Try
            With ProdMovDataGridView
                .ColumnHeadersDefaultCellStyle.Font = FonteCabeca
                ' Removing every existing column first drops the other layout's columns and the
                ' values held in them, so the grid never mixes the two shapes.
                .Columns.Clear()
                If .Columns.Count > 0 Then
                    .Columns.Clear()
                End If
                'CODIGO
                .Columns.Add("Codigo", "Código")
                ' Columns.Add appends, so column indices follow the order of these calls, with
                ' Codigo at index 0. Looking the column up by name right after Add reaches the
                ' column just created.
                .Columns("Codigo").Width = 120
                .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                'DESCRICAO
                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Width = 280
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                'QTDE
                .Columns.Add("Qtde", "Qtde.")
                .Columns("Qtde").Width = 100
                .Columns("Qtde").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' With ValueType set to Decimal, text typed into the cell is parsed as Decimal and
                ' values sort numerically. Input that doesn't parse raises the grid's DataError
                ' event instead of being stored.
                .Columns("Qtde").ValueType = GetType(Decimal)
                'COMPRA
                .Columns.Add("Compra", "Compra")
                .Columns("Compra").Width = 100
                .Columns("Compra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Compra").ValueType = GetType(Decimal)
                'DESC
                .Columns.Add("Desc", "Desc.")
                .Columns("Desc").Width = 100
                .Columns("Desc").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Desc").ValueType = GetType(Decimal)

                'PSICO
                .Columns.Add("PSICO", "PSICO")
                .Columns("PSICO").Width = 75
                .Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' A hidden column still holds a value per row that code can read and write; it is
                ' only not drawn.
                .Columns("PSICO").Visible = False

                'LOTE
                .Columns.Add("LOTE", "LOTE")
                .Columns("LOTE").Width = 70
                .Columns("LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' Visible is already True by default. LOTE is the only column after Desc that
                ' stays on screen.
                .Columns("LOTE").Visible = True

                'PMU
                .Columns.Add("PMU", "PMU")
                .Columns("PMU").Width = 70
                .Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMU").ValueType = GetType(Decimal)
                ' PMU, EMBALAGEM and DESPESAS are hidden Decimal columns that carry numbers
                ' alongside each row. KIT, below, is hidden and has no ValueType.
                .Columns("PMU").Visible = False

                .Columns.Add("EMBALAGEM", "EMBALAGEM")
                .Columns("EMBALAGEM").Width = 70
                .Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EMBALAGEM").ValueType = GetType(Decimal)
                .Columns("EMBALAGEM").Visible = False
                .Columns.Add("DESPESAS", "DESPESAS")
                .Columns("DESPESAS").Width = 70
                .Columns("DESPESAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DESPESAS").ValueType = GetType(Decimal)
                .Columns("DESPESAS").Visible = False
                .Columns.Add("KIT", "KIT")
                .Columns("KIT").Width = 70
                .Columns("KIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("KIT").Visible = False

                'DTA_FABRICACAO
                .Columns.Add("DTA_FABRICACAO", "DTA_FABRICACAO")
                .Columns("DTA_FABRICACAO").Width = 70
                .Columns("DTA_FABRICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' The two date columns have no ValueType, so no date parsing or formatting is
                ' applied to what is stored in them.
                .Columns("DTA_FABRICACAO").Visible = False

                'DTA_VENCIMENTO
                .Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
                .Columns("DTA_VENCIMENTO").Width = 70
                .Columns("DTA_VENCIMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_VENCIMENTO").Visible = False
            End With
        Catch ex As Exception
            ' The message box title names the method that failed. Any columns added before the
            ' exception remain, so the grid can be left with a partial layout.
            MessageBox.Show(Me, ex.Message, "Erro DesNormal", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds twenty-four columns, of which ten stay visible: CODIGO, DESCRICAO, PEDIDO, ATENDIDO,
    ''' RECEBIDO, ORIGEM, DESTINO, DTAPEDIDO, SEQ and LOTE. Their widths add up to 120+280+100×7+70
    ''' = 1170 pixels, wider than the 770 of DesNormal.
    ''' </summary>
    Private Sub DesTrans()
        Dim FonteCabeca As Font = FonteCab
        Try
            With ProdMovDataGridView
                .ColumnHeadersDefaultCellStyle.Font = FonteCabeca
                ' Same reset as in DesNormal: columns left by the other layout are removed before
                ' this set is appended.
                .Columns.Clear()
                If .Columns.Count > 0 Then
                    .Columns.Clear()
                End If

                'CODIGO
                .Columns.Add("CODIGO", "Código")
                .Columns("CODIGO").Width = 120
                .Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                'DESCRICAO
                .Columns.Add("DESCRICAO", "Descrição")
                .Columns("DESCRICAO").Width = 280
                .Columns("DESCRICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                'PEDIDO
                .Columns.Add("PEDIDO", "Pedido")
                .Columns("PEDIDO").Width = 100
                .Columns("PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' PEDIDO, ATENDIDO and RECEBIDO are the three Decimal quantity columns shown in
                ' this layout. They take the place of Qtde in DesNormal.
                .Columns("PEDIDO").ValueType = GetType(Decimal)
                'ATENDIDA
                .Columns.Add("ATENDIDO", "Atendido")
                .Columns("ATENDIDO").Width = 100
                .Columns("ATENDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ATENDIDO").ValueType = GetType(Decimal)
                'RECEBIDA
                .Columns.Add("RECEBIDO", "Recebido")
                .Columns("RECEBIDO").Width = 100
                .Columns("RECEBIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("RECEBIDO").ValueType = GetType(Decimal)
                'ORIGEM
                .Columns.Add("ORIGEM", "Solicitante")
                ' The header text differs from the column name: ORIGEM is shown as "Solicitante"
                ' and DESTINO as "Origem". Lookups must use the name, so the column the user reads
                ' as Origem is DESTINO.
                .Columns("ORIGEM").Width = 100
                .Columns("ORIGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                'DESTINO
                .Columns.Add("DESTINO", "Origem")
                .Columns("DESTINO").Width = 100
                .Columns("DESTINO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                'DTAPEDIDO
                .Columns.Add("DTAPEDIDO", "Data Pedido")
                .Columns("DTAPEDIDO").Width = 100
                ' DTAPEDIDO has no ValueType, so it shows whatever object is stored, with no date
                ' formatting from the grid.
                .Columns("DTAPEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                'IDE
                .Columns.Add("IDE", "IDE")
                .Columns("IDE").Width = 100
                .Columns("IDE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' IDE is hidden but typed Decimal. The order of the Visible and ValueType
                ' assignments has no effect.
                .Columns("IDE").Visible = False
                .Columns("IDE").ValueType = GetType(Decimal)

                'SEQ
                .Columns.Add("SEQ", "SEQ")
                ' SEQ is visible without a ValueType, so how it sorts and edits depends on the
                ' type of the values placed in it.
                .Columns("SEQ").Width = 100
                .Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                'ESTOQUE
                .Columns.Add("ESTOQUE", "Estoque")
                .Columns("ESTOQUE").Width = 80
                .Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ESTOQUE").ValueType = GetType(Decimal)
                ' ESTOQUE, COMPRA, PMU and VENDA are hidden Decimal columns that keep stock and
                ' price figures with each row without showing them.
                .Columns("ESTOQUE").Visible = False

                'COMPRA
                .Columns.Add("COMPRA", "COMPRA")
                .Columns("COMPRA").Width = 70
                .Columns("COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("COMPRA").ValueType = GetType(Decimal)
                .Columns("COMPRA").Visible = False

                'PMU
                .Columns.Add("PMU", "PMU")
                .Columns("PMU").Width = 75
                .Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMU").ValueType = GetType(Decimal)
                .Columns("PMU").Visible = False

                'VENDA
                .Columns.Add("VENDA", "Venda")
                .Columns("VENDA").Width = 70
                .Columns("VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VENDA").ValueType = GetType(Decimal)
                .Columns("VENDA").Visible = False

                'CODFAB
                .Columns.Add("CODFAB", "CODFAB")
                .Columns("CODFAB").Width = 75
                .Columns("CODFAB").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODFAB").Visible = False

                'PSICO
                .Columns.Add("PSICO", "PSICO")
                .Columns("PSICO").Width = 75
                .Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PSICO").Visible = False

                'DIGITADO
                .Columns.Add("DIGITADO", "DIGITADO")
                .Columns("DIGITADO").Width = 75
                .Columns("DIGITADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DIGITADO").Visible = False

                'LOTE
                .Columns.Add("LOTE", "LOTE")
                .Columns("LOTE").Width = 70
                .Columns("LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' As in DesNormal, LOTE stays visible while every column after it is hidden.
                .Columns("LOTE").Visible = True

                .Columns.Add("EMBALAGEM", "EMBALAGEM")
                .Columns("EMBALAGEM").Width = 70
                .Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EMBALAGEM").ValueType = GetType(Decimal)
                .Columns("EMBALAGEM").Visible = False
                .Columns.Add("DESPESAS", "DESPESAS")
                .Columns("DESPESAS").Width = 70
                .Columns("DESPESAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DESPESAS").ValueType = GetType(Decimal)
                .Columns("DESPESAS").Visible = False
                .Columns.Add("KIT", "KIT")
                .Columns("KIT").Width = 70
                .Columns("KIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("KIT").Visible = False

                'DTA_FABRICACAO
                .Columns.Add("DTA_FABRICACAO", "DTA_FABRICACAO")
                .Columns("DTA_FABRICACAO").Width = 70
                .Columns("DTA_FABRICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_FABRICACAO").Visible = False

                'DTA_VENCIMENTO
                .Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
                .Columns("DTA_VENCIMENTO").Width = 70
                .Columns("DTA_VENCIMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_VENCIMENTO").Visible = False

                'FLG_INATIVO
                .Columns.Add("FLG_INATIVO", "FLG_INATIVO")
                .Columns("FLG_INATIVO").Width = 70
                .Columns("FLG_INATIVO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' FLG_INATIVO exists only in this layout. It is hidden and untyped.
                .Columns("FLG_INATIVO").Visible = False
            End With
        Catch ex As Exception
            ' Errors are reported the same way as in DesNormal, with the title naming DesTrans.
            ' Columns added before the failure stay in the grid.
            MessageBox.Show(Me, ex.Message, "Erro DesTrans", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
