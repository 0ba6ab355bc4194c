' Rebuilds the column layout of ProdMovDataGridView from a one-letter movement type, so the same
' grid can show product rows for different kinds of movement. Desenhar upper-cases the type and
' passes control to one builder per case. DesCanc, DesComun and DesDev each remove every existing
' column, then add their own fixed set in a fixed order, setting width, alignment, Decimal value
' type and visibility. All of them share the bold header font held in FonteCab. Each of these
' three builders catches its own exceptions and shows them in a message box titled with its name,
' so its caller never receives the exception. Only columns are defined here; no rows are filled.
Imports System.Data.SqlClient
Imports Conexao.Conexao
Imports ClassNota.ClassNota
Imports Auxiliares.Auxiliares
Imports XmlDown.DownXml
Imports FormPro001.FormPro001
Imports Almevik.CnsProd

Partial Public Class FormInv006
    Inherits Form

    ''' <summary>
    ''' One bold 8-point Arial font, shared by every FormInv006 instance. Each builder assigns this
    ''' same object to the header style, so header text looks the same whichever layout is drawn.
    ''' </summary>
    Private Shared ReadOnly FonteCab As New Font("Arial", 8, FontStyle.Bold)

    ''' <summary>
    ''' Entry point for redrawing the grid columns, with cTipo choosing the layout. DesCanc,
    ''' DesComun and DesDev clear all columns before adding theirs, so a call that reaches them
    ''' replaces the previous layout instead of appending to it.
    ''' </summary>
    Private Sub Desenhar(cTipo As String)
        Try

            ' The comparison uses the upper-cased text, so "c" and "C" pick the same layout. A
            ' Nothing cTipo makes ToUpper throw; the Catch below reports it and no column is
            ' changed.
            Select Case cTipo.ToUpper
                Case "C"
                    DesCanc()
                Case "D"
                    DesDev()
                Case "N"
                    DesNormal()
                Case "T"
                    DesTrans()
                ' Any other value falls through to the general layout, including an empty string
                ' or a longer code such as "CT" (upper-cased to "CT", which matches no
                ' single-letter case).
                Case Else
                    DesComun()
            End Select

        Catch ex As Exception
            ' DesCanc, DesComun and DesDev catch their own errors, so this handler reports
            ' failures of the type check itself and anything that escapes DesNormal or DesTrans.
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Layout for type "C": six visible columns (code, description, quantity, value, discount,
    ''' operation) followed by twelve hidden ones, eighteen in all. Hidden columns still store a
    ''' value per row and can be read by name, so they carry product data without taking screen
    ''' space.
    ''' </summary>
    Private Sub DesCanc()

        Dim Fonte As Font

        ' Fonte only refers to the shared FonteCab object; no new font is created on each call.
        Fonte = FonteCab

        Try


            With Me.ProdMovDataGridView

                ' The header font is a grid-wide style, so it applies to every column added below
                ' without being set column by column.
                .ColumnHeadersDefaultCellStyle.Font = Fonte

                ' Cell values live in the columns, so they are lost with them. Rows must be loaded
                ' only after this layout has been built.
                .Columns.Clear()
                .Columns.Add("Codigo", "Código")
                .Columns("Codigo").Width = 120
                .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Width = 140
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                ' Qtd, Valor and Desconto are Decimal and aligned MiddleRight. The other two
                ' layouts in this file align their numeric columns BottomRight instead.
                .Columns.Add("Qtd", "Qtd.")
                .Columns("Qtd").Width = 90
                .Columns("Qtd").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Qtd").ValueType = GetType(Decimal)

                .Columns.Add("Valor", "Valor")
                .Columns("Valor").Width = 90
                .Columns("Valor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Valor").ValueType = GetType(Decimal)

                .Columns.Add("Desconto", "Desconto")
                .Columns("Desconto").Width = 90
                .Columns("Desconto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns("Desconto").ValueType = GetType(Decimal)

                ' Operacao is the last visible column of this layout; every column added after it
                ' is hidden.
                .Columns.Add("Operacao", "Operação")
                .Columns("Operacao").Width = 60
                .Columns("Operacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' Among the hidden columns of this layout, only DESPESAS is given a Decimal value
                ' type. KIT through DTA_VENCIMENTO keep the column default.
                .Columns.Add("DESPESAS", "DESPESAS")
                .Columns("DESPESAS").Width = 75
                .Columns("DESPESAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DESPESAS").ValueType = GetType(Decimal)
                .Columns("DESPESAS").Visible = False

                .Columns.Add("KIT", "KIT")
                .Columns("KIT").Width = 70
                .Columns("KIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("KIT").Visible = False

                .Columns.Add("IPI", "IPI")
                .Columns("IPI").Width = 70
                .Columns("IPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("IPI").Visible = False

                .Columns.Add("CODUN", "CODUN")
                .Columns("CODUN").Width = 70
                .Columns("CODUN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODUN").Visible = False

                .Columns.Add("ESTOQUE", "ESTOQUE")
                .Columns("ESTOQUE").Width = 70
                .Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ESTOQUE").Visible = False

                .Columns.Add("PSICO", "PSICO")
                .Columns("PSICO").Width = 70
                .Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PSICO").Visible = False

                .Columns.Add("LOTE", "LOTE")
                .Columns("LOTE").Width = 70
                .Columns("LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("LOTE").Visible = False

                .Columns.Add("COMPRA", "COMPRA")
                .Columns("COMPRA").Width = 70
                .Columns("COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("COMPRA").Visible = False

                .Columns.Add("EMBALAGEM", "EMBALAGEM")
                .Columns("EMBALAGEM").Width = 70
                .Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EMBALAGEM").Visible = False

                .Columns.Add("PMU", "PMU")
                .Columns("PMU").Width = 70
                .Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMU").Visible = False

                ' DTA_FABRICACAO and DTA_VENCIMENTO close all three layouts built in this file,
                ' always hidden and with the same names. A lookup by these names therefore finds
                ' them whichever of the three was drawn.
                .Columns.Add("DTA_FABRICACAO", "DTA_FABRICACAO")
                .Columns("DTA_FABRICACAO").Width = 70
                .Columns("DTA_FABRICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_FABRICACAO").Visible = False

                .Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
                .Columns("DTA_VENCIMENTO").Width = 70
                .Columns("DTA_VENCIMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_VENCIMENTO").Visible = False


            End With

        Catch ex As Exception
            ' If a step above throws, the grid keeps the columns added before the failure. The
            ' error only shows in this box, titled with this builder's name.
            MessageBox.Show(Me, ex.Message, "Erro DesCanc", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Default layout, used for any type letter other than C, D, N and T. It has twenty-three
    ''' visible columns covering product attributes, prices, discounts, stock, operation and
    ''' quantity, then hidden fiscal, unit and packaging columns. LOTE is the one exception and
    ''' stays visible. There are thirty-five columns in all.
    ''' </summary>
    Private Sub DesComun()

        Dim Fonte As Font

        Fonte = FonteCab
        Try


            With Me.ProdMovDataGridView

                .ColumnHeadersDefaultCellStyle.Font = Fonte
                .Columns.Clear()

                If .Columns.Count > 0 Then
                    .Columns.Clear()
                End If

                ' Code through Endereco hold text and are left-aligned. From Compra on, the
                ' numeric columns are Decimal and aligned BottomRight.
                .Columns.Add("Codigo", "Código")
                .Columns("Codigo").Width = 120
                .Columns("Codigo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Width = 140
                .Columns("Descricao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("Atributo1", "Atributo 1")
                .Columns("Atributo1").Width = 90
                .Columns("Atributo1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("Atributo2", "Atributo 2")
                .Columns("Atributo2").Width = 90
                .Columns("Atributo2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("Fabricante", "Fabricante")
                .Columns("Fabricante").Width = 90
                .Columns("Fabricante").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("Tipo", "Tipo")
                .Columns("Tipo").Width = 100
                .Columns("Tipo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("Endereco", "Endereço")
                .Columns("Endereco").Width = 100
                .Columns("Endereco").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                ' Columns are found by the name passed first to Add; the second argument is only
                ' the header text. Here the name is spelled Compra, while DesCanc and DesDev spell
                ' it COMPRA.
                .Columns.Add("Compra", "Compra")
                .Columns("Compra").Width = 70
                .Columns("Compra").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Compra").ValueType = GetType(Decimal)

                .Columns.Add("EMBALAGEM", "Embalagem")
                .Columns("EMBALAGEM").Width = 80
                .Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EMBALAGEM").ValueType = GetType(Decimal)

                .Columns.Add("Conversao", "Conversão")
                .Columns("Conversao").Width = 70
                .Columns("Conversao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Conversao").ValueType = GetType(Decimal)

                .Columns.Add("Margem", "Margem")
                .Columns("Margem").Width = 70
                .Columns("Margem").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Margem").ValueType = GetType(Decimal)

                ' The name and the caption differ here. The column named Venda is headed "Valor
                ' Mov.", and Venda1 is the one headed "Venda", so code must address these columns
                ' by name, not by caption.
                .Columns.Add("Venda", "Valor Mov.")
                .Columns("Venda").Width = 70
                .Columns("Venda").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Venda").ValueType = GetType(Decimal)

                .Columns.Add("Venda1", "Venda")
                .Columns("Venda1").Width = 70
                .Columns("Venda1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Venda1").ValueType = GetType(Decimal)

                ' There are two discount columns, headed as a percentage and as an amount. Both
                ' are Decimal, so edited text is parsed into a number.
                .Columns.Add("DescPerc", "Desc. %")
                .Columns("DescPerc").Width = 80
                .Columns("DescPerc").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DescPerc").ValueType = GetType(Decimal)

                .Columns.Add("DescVlr", "Desc. $")
                .Columns("DescVlr").Width = 80
                .Columns("DescVlr").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DescVlr").ValueType = GetType(Decimal)

                ' Unlike its numeric neighbours, Validade gets no Decimal value type and is
                ' centred.
                .Columns.Add("Validade", "Validade")
                .Columns("Validade").Width = 80
                .Columns("Validade").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("Maximo", "Máximo")
                .Columns("Maximo").Width = 70
                .Columns("Maximo").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Maximo").ValueType = GetType(Decimal)

                .Columns.Add("Estoque", "Estoque")
                .Columns("Estoque").Width = 80
                .Columns("Estoque").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Estoque").ValueType = GetType(Decimal)

                .Columns.Add("Total", "Total")
                .Columns("Total").Width = 80
                .Columns("Total").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Total").ValueType = GetType(Decimal)

                ' Operacao and Movimentacao are narrow, 40-pixel columns with centred content and
                ' no value type.
                .Columns.Add("Operacao", "Ope.")
                .Columns("Operacao").Width = 40
                .Columns("Operacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("Movimentacao", "Mov.")
                .Columns("Movimentacao").Width = 40
                .Columns("Movimentacao").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                ' Qtde and PMU are the last visible columns before the hidden run. Both are
                ' Decimal and 75 pixels wide.
                .Columns.Add("Qtde", "Qtde.")
                .Columns("Qtde").Width = 75
                .Columns("Qtde").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("Qtde").ValueType = GetType(Decimal)

                .Columns.Add("PMU", "PMU")
                .Columns("PMU").Width = 75
                .Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMU").ValueType = GetType(Decimal)

                ' From CODFAB onward, every column is hidden except LOTE. LOTE is visible in this
                ' layout and in DesDev, but hidden in DesCanc.
                .Columns.Add("CODFAB", "CODFAB")
                .Columns("CODFAB").Width = 75
                .Columns("CODFAB").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODFAB").Visible = False

                .Columns.Add("PSICO", "PSICO")
                .Columns("PSICO").Width = 75
                .Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PSICO").Visible = False

                ' TRIBUTACAO and IPI are hidden but typed Decimal. TRIBUTADO, CODSIT and CODUN
                ' keep the default type.
                .Columns.Add("TRIBUTACAO", "TRIBUTACAO")
                .Columns("TRIBUTACAO").Width = 70
                .Columns("TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TRIBUTACAO").ValueType = GetType(Decimal)
                .Columns("TRIBUTACAO").Visible = False

                .Columns.Add("TRIBUTADO", "TRIBUTADO")
                .Columns("TRIBUTADO").Width = 70
                .Columns("TRIBUTADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TRIBUTADO").Visible = False

                .Columns.Add("IPI", "IPI")
                .Columns("IPI").Width = 70
                .Columns("IPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("IPI").ValueType = GetType(Decimal)
                .Columns("IPI").Visible = False

                .Columns.Add("CODSIT", "CODSIT")
                .Columns("CODSIT").Width = 70
                .Columns("CODSIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODSIT").Visible = False

                .Columns.Add("CODUN", "CODUN")
                .Columns("CODUN").Width = 70
                .Columns("CODUN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODUN").Visible = False

                ' LOTE is set visible explicitly, so it is the only non-hidden column in the tail
                ' of this layout.
                .Columns.Add("LOTE", "LOTE")
                .Columns("LOTE").Width = 70
                .Columns("LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("LOTE").Visible = True

                .Columns.Add("DESPESAS", "DESPESAS")
                .Columns("DESPESAS").Width = 75
                .Columns("DESPESAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DESPESAS").ValueType = GetType(Decimal)
                .Columns("DESPESAS").Visible = False

                .Columns.Add("KIT", "KIT")
                .Columns("KIT").Width = 70
                .Columns("KIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("KIT").Visible = False

                .Columns.Add("DTA_FABRICACAO", "DTA_FABRICACAO")
                .Columns("DTA_FABRICACAO").Width = 70
                .Columns("DTA_FABRICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_FABRICACAO").Visible = False

                .Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
                .Columns("DTA_VENCIMENTO").Width = 70
                .Columns("DTA_VENCIMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_VENCIMENTO").Visible = False


            End With

        Catch ex As Exception
            ' Any failure mid-way leaves a partial column set, and the error is reported only
            ' here, with this builder's name in the title.
            MessageBox.Show(Me, ex.Message, "Erro DesComun", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Layout for type "D". It opens with code and a wider, 280-pixel description, then received
    ''' and returned quantities side by side. Among the later columns only SEQ, TIPO and LOTE stay
    ''' visible, making seven visible columns in total. The rest hold hidden pricing, tax, invoice,
    ''' unit and packaging data.
    ''' </summary>
    Private Sub DesDev()

        Dim Fonte As Font

        Fonte = FonteCab
        Try


            With Me.ProdMovDataGridView

                .ColumnHeadersDefaultCellStyle.Font = Fonte

                .Columns.Clear()

                If .Columns.Count > 0 Then
                    .Columns.Clear()
                End If


                ' Column names in this layout are upper case (CODIGO, DESCRICAO), while DesCanc
                ' and DesComun use Codigo and Descricao.
                .Columns.Add("CODIGO", "Código")
                .Columns("CODIGO").Width = 120
                .Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                ' The description gets twice the width it has in the other layouts, taking room
                ' freed by the few visible columns here.
                .Columns.Add("DESCRICAO", "Descrição")
                .Columns("DESCRICAO").Width = 280
                .Columns("DESCRICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft


                ' RECEBIDO and DEVOLVIDO are Decimal, so the grid parses typed text into a number.
                ' Text that cannot be converted raises the grid's DataError instead of being
                ' stored.
                .Columns.Add("RECEBIDO", "Recebido")
                .Columns("RECEBIDO").Width = 100
                .Columns("RECEBIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("RECEBIDO").ValueType = GetType(Decimal)

                .Columns.Add("DEVOLVIDO", "Devolvido")
                .Columns("DEVOLVIDO").Width = 100
                .Columns("DEVOLVIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEVOLVIDO").ValueType = GetType(Decimal)

                ' IDE is hidden yet typed Decimal. SEQ right after it has no Visible setting, so
                ' it shows, although it has no value type.
                .Columns.Add("IDE", "IDE")
                .Columns("IDE").Width = 100
                .Columns("IDE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("IDE").Visible = False
                .Columns("IDE").ValueType = GetType(Decimal)

                .Columns.Add("SEQ", "SEQ")
                .Columns("SEQ").Width = 100
                .Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                ' VENDA is a hidden Decimal column in this layout; DesComun uses a visible column
                ' named Venda headed "Valor Mov.".
                .Columns.Add("VENDA", "VENDA")
                .Columns("VENDA").Width = 70
                .Columns("VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VENDA").ValueType = GetType(Decimal)
                .Columns("VENDA").Visible = False


                .Columns.Add("CODFAB", "CODFAB")
                .Columns("CODFAB").Width = 75
                .Columns("CODFAB").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODFAB").Visible = False

                ' This column is named DESC but headed DESC1, so lookups must use DESC.
                .Columns.Add("DESC", "DESC1")
                .Columns("DESC").Width = 70
                .Columns("DESC").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DESC").ValueType = GetType(Decimal)
                .Columns("DESC").Visible = False

                ' SUBSTITUICAO, TRIBUTACAO and IPI are hidden Decimal columns; TRIBUTADO between
                ' them keeps the default type.
                .Columns.Add("SUBSTITUICAO", "SUBSTITUICAO")
                .Columns("SUBSTITUICAO").Width = 70
                .Columns("SUBSTITUICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("SUBSTITUICAO").ValueType = GetType(Decimal)
                .Columns("SUBSTITUICAO").Visible = False

                .Columns.Add("TRIBUTACAO", "TRIBUTACAO")
                .Columns("TRIBUTACAO").Width = 70
                .Columns("TRIBUTACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TRIBUTACAO").ValueType = GetType(Decimal)
                .Columns("TRIBUTACAO").Visible = False

                .Columns.Add("TRIBUTADO", "TRIBUTADO")
                .Columns("TRIBUTADO").Width = 70
                .Columns("TRIBUTADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TRIBUTADO").Visible = False

                .Columns.Add("IPI", "IPI")
                .Columns("IPI").Width = 70
                .Columns("IPI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("IPI").ValueType = GetType(Decimal)
                .Columns("IPI").Visible = False

                ' CFOP, CODCLA, CLASSIFICACAO and CODSIT are hidden and have no value type.
                .Columns.Add("CFOP", "CFOP")
                .Columns("CFOP").Width = 70
                .Columns("CFOP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CFOP").Visible = False

                .Columns.Add("CODCLA", "CODCLA")
                .Columns("CODCLA").Width = 70
                .Columns("CODCLA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODCLA").Visible = False

                .Columns.Add("CLASSIFICACAO", "CLASSIFICACAO")
                .Columns("CLASSIFICACAO").Width = 70
                .Columns("CLASSIFICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CLASSIFICACAO").Visible = False

                .Columns.Add("CODSIT", "CODSIT")
                .Columns("CODSIT").Width = 70
                .Columns("CODSIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODSIT").Visible = False

                ' TIPO has no Visible line, so it stays visible in the middle of the hidden run,
                ' between CODSIT and ESTOQUE.
                .Columns.Add("TIPO", "TIPO")
                .Columns("TIPO").Width = 70
                .Columns("TIPO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                ' ESTOQUE, COMPRA and PMU are hidden here but typed Decimal. In DesComun, Estoque
                ' and PMU are visible.
                .Columns.Add("ESTOQUE", "ESTOQUE")
                .Columns("ESTOQUE").Width = 70
                .Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ESTOQUE").ValueType = GetType(Decimal)
                .Columns("ESTOQUE").Visible = False

                .Columns.Add("COMPRA", "COMPRA")
                .Columns("COMPRA").Width = 70
                .Columns("COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("COMPRA").ValueType = GetType(Decimal)
                .Columns("COMPRA").Visible = False

                .Columns.Add("PMU", "PMU")
                .Columns("PMU").Width = 75
                .Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMU").ValueType = GetType(Decimal)
                .Columns("PMU").Visible = False


                ' NOTA and DTANOTA are hidden columns that appear only in this layout among the
                ' three built in this file.
                .Columns.Add("NOTA", "NOTA")
                .Columns("NOTA").Width = 75
                .Columns("NOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("NOTA").Visible = False

                .Columns.Add("DTANOTA", "DTANOTA")
                .Columns("DTANOTA").Width = 75
                .Columns("DTANOTA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTANOTA").Visible = False

                .Columns.Add("PSICO", "PSICO")
                .Columns("PSICO").Width = 75
                .Columns("PSICO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PSICO").Visible = False

                ' CODUN is headed UNIDADE here, while DesCanc and DesComun head it CODUN; the
                ' lookup name is the same in all three.
                .Columns.Add("CODUN", "UNIDADE")
                .Columns("CODUN").Width = 70
                .Columns("CODUN").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("CODUN").Visible = False

                ' LOTE is visible in this layout, as in DesComun.
                .Columns.Add("LOTE", "LOTE")
                .Columns("LOTE").Width = 70
                .Columns("LOTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("LOTE").Visible = True


                ' EMBALAGEM is hidden and Decimal here, while DesComun shows it with the caption
                ' Embalagem.
                .Columns.Add("EMBALAGEM", "EMBALAGEM")
                .Columns("EMBALAGEM").Width = 75
                .Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EMBALAGEM").ValueType = GetType(Decimal)
                .Columns("EMBALAGEM").Visible = False

                .Columns.Add("DESPESAS", "DESPESAS")
                .Columns("DESPESAS").Width = 75
                .Columns("DESPESAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DESPESAS").ValueType = GetType(Decimal)
                .Columns("DESPESAS").Visible = False

                .Columns.Add("KIT", "KIT")
                .Columns("KIT").Width = 70
                .Columns("KIT").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("KIT").Visible = False

                ' BASE, BASERET and BASEST are hidden Decimal columns found only in this layout.
                .Columns.Add("BASE", "BASE")
                .Columns("BASE").Width = 75
                .Columns("BASE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("BASE").ValueType = GetType(Decimal)
                .Columns("BASE").Visible = False

                .Columns.Add("BASERET", "BASE RETIDA")
                .Columns("BASERET").Width = 75
                .Columns("BASERET").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("BASERET").ValueType = GetType(Decimal)
                .Columns("BASERET").Visible = False

                .Columns.Add("BASEST", "BASE ST")
                .Columns("BASEST").Width = 75
                .Columns("BASEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("BASEST").ValueType = GetType(Decimal)
                .Columns("BASEST").Visible = False

                .Columns.Add("DTA_FABRICACAO", "DTA_FABRICACAO")
                .Columns("DTA_FABRICACAO").Width = 70
                .Columns("DTA_FABRICACAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_FABRICACAO").Visible = False

                .Columns.Add("DTA_VENCIMENTO", "DTA_VENCIMENTO")
                .Columns("DTA_VENCIMENTO").Width = 70
                .Columns("DTA_VENCIMENTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DTA_VENCIMENTO").Visible = False
            End With

        Catch ex As Exception
            ' As in the other builders, an error mid-way leaves a partial layout and is reported
            ' only through this box, with no exception passed back to Desenhar.
            MessageBox.Show(Me, ex.Message, "Erro DesDev", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


End Class
