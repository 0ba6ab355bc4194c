' Builds the column layout of the product grid on a purchase-order form, picking one of two
' layouts from the status of the current order row, drPedido. Desenhar appends every column by
' name to ProdutosDataGridView in a fixed sequence. Each column gets a width, an alignment and the
' shared oFont, and numeric columns also get a Decimal value type. A checkbox column named Sel is
' built first but added near the end. Ten or twelve columns are visible depending on the mode; the
' rest are created hidden, so they exist and can be addressed by name without taking screen space.
Imports Conexao.ModVariaveis
Imports System.Data.SqlClient
Imports Auxiliares.clsLerSQL
Imports Auxiliares
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads drPedido and oFont, so both must be set before it runs. Nothing removes existing
    ''' columns first, so each call appends the whole set again to whatever the grid already holds.
    ''' </summary>
    Private Sub Desenhar()

        Dim bEstoque As Boolean = True 'Se for true é porque é estoque se for false é venda atendida
        ' Built before the grid is touched but added only after EstoqueAnterior, so on screen it
        ' comes after Total, the last visible column added before it.
        Dim nColSel As New DataGridViewCheckBoxColumn

        ' Any exception, including one from reading the order status, jumps to the Catch below.
        ' Columns added before the failure stay in the grid, and the later ones are never added.
        Try

            ' Only status G switches to the sale layout; any other status value keeps the default
            ' stock layout. Example: with status G, bEstoque becomes False, which hides Mínimo,
            ' Informada and Calculada and shows Atendido.
            If drPedido!status_Pedido = "G" Then 'se estiver gravado
                bEstoque = False
            End If

            With nColSel

                ' TrueValue and FalseValue are Boolean, so a ticked cell reports True and an
                ' unticked one False, and code reading the Sel cell can compare it directly.
                .TrueValue = True
                .FalseValue = False
                ' The empty header keeps the narrow 30-pixel column free of text. The Name Sel is
                ' the key used to find the column.
                .HeaderText = ""
                .Name = "Sel"
                .Width = 30

            End With

            ' Columns.Add(name, header) appends a text-box column, and the name is the key that
            ' every Columns.Item lookup below uses. A name that doesn't match at one of those
            ' lookups breaks the build at that point, and the Catch reports it.
            With ProdutosDataGridView

                ' Sets the grid-level font. Each column also gets oFont in its own
                ' DefaultCellStyle, and a column's style takes precedence over the grid's default
                ' cell style when cells are painted.
                .Font = oFont

                .Columns.Add("CODIGO", "CODIGO")
                .Columns.Item("CODIGO").Width = 100
                ' Text columns align bottom-left and numeric ones bottom-right, so digits line up
                ' in the quantity and value columns.
                .Columns.Item("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns.Item("CODIGO").Visible = True
                .Columns.Item("CODIGO").DefaultCellStyle.Font = oFont

                .Columns.Add("Descricao", "Descrição")
                ' The description width trades off against the extra columns of stock mode. In
                ' stock mode the visible widths sum to 780 pixels (description 110, plus Mínimo
                ' 50, Informada 70 and Calculada 60). In sale mode they sum to 760 (description
                ' 210, plus Atendido 60). Both totals include the 30-pixel Sel column.
                If bEstoque = True Then
                    .Columns.Item("Descricao").Width = 110
                Else
                    .Columns.Item("Descricao").Width = 210
                End If
                .Columns.Item("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns.Item("Descricao").DefaultCellStyle.Font = oFont

                .Columns.Add("PENDENTE", "Pend.")
                .Columns.Item("PENDENTE").Width = 50
                .Columns.Item("PENDENTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' ValueType Decimal makes the grid treat the cell value as Decimal when formatting
                ' it for display and when parsing what the user types. Text that won't parse
                ' raises the grid's DataError instead of being stored.
                .Columns.Item("PENDENTE").ValueType = GetType(Decimal)
                .Columns.Item("PENDENTE").DefaultCellStyle.Font = oFont

                .Columns.Add("Pedido", "Pedido")
                .Columns.Item("Pedido").Width = 50
                .Columns.Item("Pedido").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Pedido").ValueType = GetType(Decimal)
                .Columns.Item("Pedido").DefaultCellStyle.Font = oFont

                .Columns.Add("Estoque", "Estoque")
                .Columns.Item("Estoque").Width = 60
                .Columns.Item("Estoque").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Estoque").ValueType = GetType(Decimal)
                .Columns.Item("Estoque").DefaultCellStyle.Font = oFont

                .Columns.Add("EstoqueMinimo", "Mínimo")
                .Columns.Item("EstoqueMinimo").Width = 50
                .Columns.Item("EstoqueMinimo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("EstoqueMinimo").ValueType = GetType(Decimal)
                .Columns.Item("EstoqueMinimo").DefaultCellStyle.Font = oFont
                ' Mínimo, Informada and Calculada are shown only in stock mode; their Visible
                ' property follows bEstoque directly.
                .Columns.Item("EstoqueMinimo").Visible = bEstoque

                .Columns.Add("DemandaInformada", "Informada")
                .Columns.Item("DemandaInformada").Width = 70
                .Columns.Item("DemandaInformada").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("DemandaInformada").ValueType = GetType(Decimal)
                .Columns.Item("DemandaInformada").DefaultCellStyle.Font = oFont
                .Columns.Item("DemandaInformada").Visible = bEstoque

                .Columns.Add("DemandaCalculada", "Calculada")
                .Columns.Item("DemandaCalculada").Width = 60
                .Columns.Item("DemandaCalculada").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("DemandaCalculada").ValueType = GetType(Decimal)
                .Columns.Item("DemandaCalculada").DefaultCellStyle.Font = oFont
                .Columns.Item("DemandaCalculada").Visible = bEstoque

                .Columns.Add("Atendido", "Atendido")
                .Columns.Item("Atendido").Width = 60
                .Columns.Item("Atendido").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Atendido").ValueType = GetType(Decimal)
                ' Atendido is the inverse: it is visible only when the order status is G. Exactly
                ' one of the two column groups is on screen at a time.
                .Columns.Item("Atendido").Visible = Not bEstoque
                .Columns.Item("Atendido").DefaultCellStyle.Font = oFont

                ' Compra, Unitario and Total stay visible in both modes and are the last visible
                ' columns before Sel.
                .Columns.Add("Compra", "Compra")
                .Columns.Item("Compra").Width = 60
                .Columns.Item("Compra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Compra").ValueType = GetType(Decimal)
                .Columns.Item("Compra").DefaultCellStyle.Font = oFont

                ' Setting Visible to True only restates the default, as with CODIGO; these columns
                ' show in every mode.
                .Columns.Add("Unitario", "Unitario")
                .Columns.Item("Unitario").Width = 70
                .Columns.Item("Unitario").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Unitario").ValueType = GetType(Decimal)
                .Columns.Item("Unitario").Visible = True
                .Columns.Item("Unitario").DefaultCellStyle.Font = oFont

                .Columns.Add("Total", "Total")
                .Columns.Item("Total").Width = 70
                .Columns.Item("Total").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Total").ValueType = GetType(Decimal)
                .Columns.Item("Total").DefaultCellStyle.Font = oFont

                ' From here on, columns are created hidden. The grid keeps their cells for each
                ' row, and code can read or write them by name, but the user never sees them.
                .Columns.Add("Embalagem", "Embalagem")
                .Columns.Item("Embalagem").Width = 80
                .Columns.Item("Embalagem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Embalagem").Visible = False
                .Columns.Item("Embalagem").ValueType = GetType(Decimal)
                .Columns.Item("Embalagem").DefaultCellStyle.Font = oFont

                ' Sugestao, Linha and Fabricante have no ValueType, so their cells hold whatever
                ' object is assigned and display its default text form.
                .Columns.Add("Sugestao", "Sugestão")
                .Columns.Item("Sugestao").Width = 80
                .Columns.Item("Sugestao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Sugestao").Visible = False
                .Columns.Item("Sugestao").DefaultCellStyle.Font = oFont

                .Columns.Add("Linha", "Linha")
                .Columns.Item("Linha").Width = 80
                .Columns.Item("Linha").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Linha").Visible = False
                .Columns.Item("Linha").DefaultCellStyle.Font = oFont

                .Columns.Add("Fabricante", "Fabricante")
                .Columns.Item("Fabricante").Width = 80
                .Columns.Item("Fabricante").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Fabricante").Visible = False
                .Columns.Item("Fabricante").DefaultCellStyle.Font = oFont

                .Columns.Add("Tributacao", "Tributacao")
                .Columns.Item("Tributacao").Width = 80
                .Columns.Item("Tributacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Tributacao").Visible = False
                ' Tributacao and Margem are Decimal, unlike the neighbouring text-only Linha,
                ' Fabricante and attribute columns.
                .Columns.Item("Tributacao").ValueType = GetType(Decimal)
                .Columns.Item("Tributacao").DefaultCellStyle.Font = oFont

                .Columns.Add("Margem", "Margem")
                .Columns.Item("Margem").Width = 80
                .Columns.Item("Margem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Margem").Visible = False
                .Columns.Item("Margem").ValueType = GetType(Decimal)
                .Columns.Item("Margem").DefaultCellStyle.Font = oFont

                .Columns.Add("Atributo1", "Atributo1")
                .Columns.Item("Atributo1").Width = 80
                .Columns.Item("Atributo1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Atributo1").Visible = False
                .Columns.Item("Atributo1").DefaultCellStyle.Font = oFont

                .Columns.Add("Atributo2", "Atributo2")
                .Columns.Item("Atributo2").Width = 80
                .Columns.Item("Atributo2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("Atributo2").Visible = False
                .Columns.Item("Atributo2").DefaultCellStyle.Font = oFont


                ' AbcQtd and AbcValor share the header ABC, and RankingQtd and RankingValor have
                ' near-identical headers. Code must tell these columns apart by Name, not by
                ' HeaderText.
                .Columns.Add("AbcQtd", "ABC")
                .Columns.Item("AbcQtd").Width = 80
                .Columns.Item("AbcQtd").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("AbcQtd").Visible = False
                .Columns.Item("AbcQtd").DefaultCellStyle.Font = oFont

                .Columns.Add("AbcValor", "ABC")
                .Columns.Item("AbcValor").Width = 80
                .Columns.Item("AbcValor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("AbcValor").Visible = False
                .Columns.Item("AbcValor").DefaultCellStyle.Font = oFont

                .Columns.Add("RankingQtd", "Raking")
                .Columns.Item("RankingQtd").Width = 80
                .Columns.Item("RankingQtd").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("RankingQtd").Visible = False
                .Columns.Item("RankingQtd").DefaultCellStyle.Font = oFont

                .Columns.Add("RankingValor", "Ranking")
                .Columns.Item("RankingValor").Width = 80
                .Columns.Item("RankingValor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("RankingValor").Visible = False
                .Columns.Item("RankingValor").DefaultCellStyle.Font = oFont

                .Columns.Add("UltimaCompra", "Ultima Compra")
                .Columns.Item("UltimaCompra").Width = 80
                .Columns.Item("UltimaCompra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("UltimaCompra").Visible = False
                .Columns.Item("UltimaCompra").DefaultCellStyle.Font = oFont

                .Columns.Add("UltimaVenda", "UltimaVenda")
                .Columns.Item("UltimaVenda").Width = 80
                .Columns.Item("UltimaVenda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("UltimaVenda").Visible = False
                .Columns.Item("UltimaVenda").DefaultCellStyle.Font = oFont

                .Columns.Add("ValorCompra", "Vlr Compra")
                .Columns.Item("ValorCompra").Width = 80
                .Columns.Item("ValorCompra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("ValorCompra").Visible = False
                .Columns.Item("ValorCompra").ValueType = GetType(Decimal)
                .Columns.Item("ValorCompra").DefaultCellStyle.Font = oFont

                .Columns.Add("ValorVenda", "Vlr Venda")
                .Columns.Item("ValorVenda").Width = 80
                .Columns.Item("ValorVenda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("ValorVenda").Visible = False
                .Columns.Item("ValorVenda").ValueType = GetType(Decimal)
                .Columns.Item("ValorVenda").DefaultCellStyle.Font = oFont

                ' TRIBUTADO is a separate column from the Decimal Tributacao above and has no
                ' value type of its own.
                .Columns.Add("TRIBUTADO", "TRIBUTADO")
                .Columns.Item("TRIBUTADO").Width = 80
                .Columns.Item("TRIBUTADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("TRIBUTADO").Visible = False
                .Columns.Item("TRIBUTADO").DefaultCellStyle.Font = oFont

                .Columns.Add("SEQ", "SEQ")
                .Columns.Item("SEQ").Width = 80
                .Columns.Item("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("SEQ").Visible = False
                .Columns.Item("SEQ").DefaultCellStyle.Font = oFont

                .Columns.Add("FALTAS", "FALTAS")
                .Columns.Item("FALTAS").Width = 80
                .Columns.Item("FALTAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("FALTAS").Visible = False
                .Columns.Item("FALTAS").DefaultCellStyle.Font = oFont

                ' VLRVENDA is a separate column from ValorVenda. Its header, VLR_VENDA, differs
                ' from its Name, so lookups must use VLRVENDA.
                .Columns.Add("VLRVENDA", "VLR_VENDA")
                .Columns.Item("VLRVENDA").Width = 80
                .Columns.Item("VLRVENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLRVENDA").Visible = False
                .Columns.Item("VLRVENDA").ValueType = GetType(Decimal)
                .Columns.Item("VLRVENDA").DefaultCellStyle.Font = oFont

                .Columns.Add("VLRDESC1", "VLRDESC1")
                .Columns.Item("VLRDESC1").Width = 80
                .Columns.Item("VLRDESC1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLRDESC1").Visible = False
                .Columns.Item("VLRDESC1").ValueType = GetType(Decimal)
                .Columns.Item("VLRDESC1").DefaultCellStyle.Font = oFont

                ' ALTERNATIVO, CFOP, NOTA and FORNECEDOR are hidden text columns with no
                ' ValueType, so they store whatever object is assigned to them.
                .Columns.Add("ALTERNATIVO", "ALTERNATIVO")
                .Columns.Item("ALTERNATIVO").Width = 80
                .Columns.Item("ALTERNATIVO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("ALTERNATIVO").Visible = False
                .Columns.Item("ALTERNATIVO").DefaultCellStyle.Font = oFont

                .Columns.Add("CFOP", "CFOP")
                .Columns.Item("CFOP").Width = 80
                .Columns.Item("CFOP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("CFOP").Visible = False
                .Columns.Item("CFOP").DefaultCellStyle.Font = oFont

                .Columns.Add("NOTA", "NOTA")
                .Columns.Item("NOTA").Width = 80
                .Columns.Item("NOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("NOTA").Visible = False
                .Columns.Item("NOTA").DefaultCellStyle.Font = oFont

                .Columns.Add("FORNECEDOR", "FORNECEDOR")
                .Columns.Item("FORNECEDOR").Width = 80
                .Columns.Item("FORNECEDOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("FORNECEDOR").Visible = False
                .Columns.Item("FORNECEDOR").DefaultCellStyle.Font = oFont

                .Columns.Add("FANTASIA_EMPRESA", "FANTASIA_EMPRESA")
                .Columns.Item("FANTASIA_EMPRESA").Width = 80
                .Columns.Item("FANTASIA_EMPRESA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("FANTASIA_EMPRESA").ValueType = System.Type.GetType("Decimal")
                .Columns.Item("FANTASIA_EMPRESA").DefaultCellStyle.Font = oFont
                .Columns.Item("FANTASIA_EMPRESA").Visible = False

                .Columns.Add("DSC_GRUPO_PRODUTO", "DSC_GRUPO_PRODUTO")
                .Columns.Item("DSC_GRUPO_PRODUTO").Width = 80
                .Columns.Item("DSC_GRUPO_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("DSC_GRUPO_PRODUTO").ValueType = System.Type.GetType("Decimal")
                .Columns.Item("DSC_GRUPO_PRODUTO").DefaultCellStyle.Font = oFont
                .Columns.Item("DSC_GRUPO_PRODUTO").Visible = False

                .Columns.Add("DSC_TECNICO", "DSC_TECNICO")
                .Columns.Item("DSC_TECNICO").Width = 80
                .Columns.Item("DSC_TECNICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("DSC_TECNICO").ValueType = System.Type.GetType("Decimal")
                .Columns.Item("DSC_TECNICO").DefaultCellStyle.Font = oFont
                .Columns.Item("DSC_TECNICO").Visible = False

                ' DTA_HRA_NOTA has no ValueType, so a date stored in it keeps its own type rather
                ' than being parsed as a number.
                .Columns.Add("DTA_HRA_NOTA", "DTA_HRA_NOTA")
                .Columns.Item("DTA_HRA_NOTA").Width = 80
                .Columns.Item("DTA_HRA_NOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("DTA_HRA_NOTA").DefaultCellStyle.Font = oFont
                .Columns.Item("DTA_HRA_NOTA").Visible = False

                ' EstoqueAnterior is the last column added before Sel, so Sel follows it in the
                ' column order.
                .Columns.Add("EstoqueAnterior", "Estoq. ant")
                .Columns.Item("EstoqueAnterior").Width = 100
                .Columns.Item("EstoqueAnterior").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("EstoqueAnterior").ValueType = GetType(Decimal)
                .Columns.Item("EstoqueAnterior").DefaultCellStyle.Font = oFont
                .Columns.Item("EstoqueAnterior").Visible = False

                ' Sel is added as a ready-made column object rather than by name and header. It
                ' keeps Visible at its default of True, so it is the only visible column after
                ' Total.
                .Columns.Add(nColSel)

                ' These columns get only a name and Visible False. Their width, alignment and font
                ' stay at the DataGridView defaults, which matters only if one is later made
                ' visible.
                .Columns.Add("COD_LINHA_PRODUTO", "COD_LINHA_PRODUTO")
                .Columns.Item("COD_LINHA_PRODUTO").Visible = False

                .Columns.Add("DSC_OBSERVACAO", "DSC_OBSERVACAO")
                .Columns.Item("DSC_OBSERVACAO").Visible = False

                .Columns.Add("DSC_UNIDADE_MEDIDA", "DSC_UNIDADE_MEDIDA")
                .Columns.Item("DSC_UNIDADE_MEDIDA").Visible = False

                .Columns.Add("QTA_INFO", "QTA_INFO")
                .Columns.Item("QTA_INFO").Visible = False

                .Columns.Add("QTD_DURACAO", "QTD_DURACAO")
                .Columns.Item("QTD_DURACAO").Visible = False

                ' Unlike the name-only columns around it, VALORITEM gets full formatting and a
                ' Decimal type, so it can display numbers as soon as it is made visible.
                .Columns.Add("VALORITEM", "VALORITEM")
                .Columns.Item("VALORITEM").Width = 100
                .Columns.Item("VALORITEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VALORITEM").ValueType = GetType(Decimal)
                .Columns.Item("VALORITEM").DefaultCellStyle.Font = oFont
                .Columns.Item("VALORITEM").Visible = False

                ' The group from DSC_FANTASIA_COMPRA to QTD_PEDIDO_COMPRA carries the _COMPRA
                ' suffix. VLR_SUBSTITUICAO, VLR_OUTROS, VLR_IPI and VLR_FCP after it use the same
                ' names without the suffix, so code must pick the right one of each pair by exact
                ' name.
                .Columns.Add("DSC_FANTASIA_COMPRA", "DSC_FANTASIA_COMPRA")
                .Columns.Item("DSC_FANTASIA_COMPRA").Visible = False


                .Columns.Add("NRO_NOTA_COMPRA", "NRO_NOTA_COMPRA")
                .Columns.Item("NRO_NOTA_COMPRA").Visible = False

                .Columns.Add("DTA_NOTA_COMPRA", "DTA_NOTA_COMPRA")
                .Columns.Item("DTA_NOTA_COMPRA").Visible = False

                ' The value columns in this group are Decimal and bottom-right aligned, like their
                ' unsuffixed counterparts further down.
                .Columns.Add("VLR_ITEM_COMPRA", "VLR_ITEM_COMPRA")
                .Columns.Item("VLR_ITEM_COMPRA").Width = 100
                .Columns.Item("VLR_ITEM_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_ITEM_COMPRA").ValueType = GetType(Decimal)
                .Columns.Item("VLR_ITEM_COMPRA").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_ITEM_COMPRA").Visible = False

                .Columns.Add("VLR_SUBSTITUICAO_COMPRA", "VLR_SUBSTITUICAO_COMPRA")
                .Columns.Item("VLR_SUBSTITUICAO_COMPRA").Width = 100
                .Columns.Item("VLR_SUBSTITUICAO_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_SUBSTITUICAO_COMPRA").ValueType = GetType(Decimal)
                .Columns.Item("VLR_SUBSTITUICAO_COMPRA").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_SUBSTITUICAO_COMPRA").Visible = False

                .Columns.Add("VLR_OUTROS_COMPRA", "VLR_OUTROS_COMPRA")
                .Columns.Item("VLR_OUTROS_COMPRA").Width = 100
                .Columns.Item("VLR_OUTROS_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_OUTROS_COMPRA").ValueType = GetType(Decimal)
                .Columns.Item("VLR_OUTROS_COMPRA").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_OUTROS_COMPRA").Visible = False

                .Columns.Add("VLR_IPI_COMPRA", "VLR_IPI_COMPRA")
                .Columns.Item("VLR_IPI_COMPRA").Width = 100
                .Columns.Item("VLR_IPI_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_IPI_COMPRA").ValueType = GetType(Decimal)
                .Columns.Item("VLR_IPI_COMPRA").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_IPI_COMPRA").Visible = False

                .Columns.Add("VLR_FCP_COMPRA", "VLR_FCP_COMPRA")
                .Columns.Item("VLR_FCP_COMPRA").Width = 100
                .Columns.Item("VLR_FCP_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_FCP_COMPRA").ValueType = GetType(Decimal)
                .Columns.Item("VLR_FCP_COMPRA").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_FCP_COMPRA").Visible = False

                .Columns.Add("VLR_DESC1_COMPRA", "VLR_DESC1_COMPRA")
                .Columns.Item("VLR_DESC1_COMPRA").Width = 100
                .Columns.Item("VLR_DESC1_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_DESC1_COMPRA").ValueType = GetType(Decimal)
                .Columns.Item("VLR_DESC1_COMPRA").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_DESC1_COMPRA").Visible = False

                ' QTD_PEDIDO_COMPRA is the only quantity in the _COMPRA group; the rest of the
                ' group holds values or text.
                .Columns.Add("QTD_PEDIDO_COMPRA", "QTD_PEDIDO_COMPRA")
                .Columns.Item("QTD_PEDIDO_COMPRA").Width = 100
                .Columns.Item("QTD_PEDIDO_COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("QTD_PEDIDO_COMPRA").ValueType = GetType(Decimal)
                .Columns.Item("QTD_PEDIDO_COMPRA").DefaultCellStyle.Font = oFont
                .Columns.Item("QTD_PEDIDO_COMPRA").Visible = False


                ' These are the unsuffixed counterparts of the _COMPRA value columns above. Each
                ' is Decimal, hidden and 100 pixels wide, the same as its suffixed twin.
                .Columns.Add("VLR_SUBSTITUICAO", "VLR_SUBSTITUICAO")
                .Columns.Item("VLR_SUBSTITUICAO").Width = 100
                .Columns.Item("VLR_SUBSTITUICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_SUBSTITUICAO").ValueType = GetType(Decimal)
                .Columns.Item("VLR_SUBSTITUICAO").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_SUBSTITUICAO").Visible = False

                .Columns.Add("VLR_OUTROS", "VLR_OUTROS")
                .Columns.Item("VLR_OUTROS").Width = 100
                .Columns.Item("VLR_OUTROS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_OUTROS").ValueType = GetType(Decimal)
                .Columns.Item("VLR_OUTROS").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_OUTROS").Visible = False

                .Columns.Add("VLR_IPI", "VLR_IPI")
                .Columns.Item("VLR_IPI").Width = 100
                .Columns.Item("VLR_IPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_IPI").ValueType = GetType(Decimal)
                .Columns.Item("VLR_IPI").DefaultCellStyle.Font = oFont
                .Columns.Item("VLR_IPI").Visible = False

                .Columns.Add("VLR_FCP", "VLR_FCP")
                .Columns.Item("VLR_FCP").Width = 100
                .Columns.Item("VLR_FCP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Item("VLR_FCP").ValueType = GetType(Decimal)
                .Columns.Item("VLR_FCP").DefaultCellStyle.Font = oFont
                ' VLR_FCP is the last column added, so it sits at the end of the column
                ' collection.
                .Columns.Item("VLR_FCP").Visible = False
            End With

        Catch ex As Exception
            ' Errors are shown in a modal message box and not rethrown, so the caller carries on
            ' with a partly built grid if any step failed.
            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The Load handler has no body, so loading the form neither builds the columns nor reads
    ''' drPedido. Desenhar has to be called for the grid to get its columns.
    ''' </summary>
    Private Sub FormCpa011_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
