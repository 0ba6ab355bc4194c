' Partial form class that lays out the product grid, loads its data and prints transfer reports,
' all sharing module state such as _dsLoja, _strRel, _oFont and _oComando. On Load, a fresh
' _dsSelecao is created, the shared connection is attached to _oComando, and Carrega runs. On
' Shown, if the first table of _dsLoja has rows, the grid and fields are filled and focus goes to
' TransferirTextBox; otherwise the form hides, informs the user and calls Sair. Desenhar builds
' the grid columns, whose names are the keys other code uses to read cells. GeraRelatorio prints
' either one report per table of _dsLoja or one report from the rows currently in
' ProdutosDataGridView.
Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

#Region "Método "

    ''' <summary>
    ''' Builds every column of ProdutosDataGridView in code, in display order. Each column is added
    ''' with a Name and a header text, and then looked up by that Name to set width in pixels,
    ''' alignment, value type, font and visibility. Header texts repeat ("Informada", "Calculada",
    ''' "ABC", "Ranking", "Estoque", "Pendente"), so header text cannot identify a column; only the
    ''' Name can.
    ''' </summary>
    Private Sub Desenhar()
        ' Explicit TrueValue/FalseValue and a Boolean ValueType make the cell value read back as
        ' True/False. The column is created outside the Try and inserted later, after PMULOJADEST,
        ' under the key "Sel".
        Dim ColumnCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn() 'Cria Coluina Booleana
        With ColumnCheck
            .FalseValue = False
            .TrueValue = True
            .ValueType = GetType(Boolean)
            .Name = "Sel"
            .HeaderText = ""
            .Width = 25
        End With
        ' If any step throws, the message box below is shown and the columns already added stay in
        ' the grid, so the layout can be left partial.
        Try
            With Me.ProdutosDataGridView
                ' The grid font is set first. Columns that do not set DefaultCellStyle.Font
                ' themselves, such as PMULOJAOR, EMBALAGEMLOJAOR, COMPRALOJAOR and
                ' ESTOQUELOJADEST, fall back to the grid's default style.
                .Font = _oFont
                ' The first argument is the Name used by every .Columns("...") lookup below and by
                ' cell access elsewhere. The second argument is only the visible header.
                .Columns.Add("CODIGO", "Código")
                .Columns("CODIGO").Width = 60
                .Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("CODIGO").DefaultCellStyle.Font = _oFont

                .Columns.Add("DESCRICAO", "Descrição")
                .Columns("DESCRICAO").Width = 115
                .Columns("DESCRICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("DESCRICAO").DefaultCellStyle.Font = _oFont

                .Columns.Add("ESTOQUELOJAOR", "Estoque")
                .Columns("ESTOQUELOJAOR").Width = 55
                .Columns("ESTOQUELOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' With a Decimal ValueType, the grid sorts this column numerically and parses
                ' edited text as Decimal. Text that does not parse raises the grid's DataError
                ' rather than being stored as a string.
                .Columns("ESTOQUELOJAOR").ValueType = GetType(Decimal)
                .Columns("ESTOQUELOJAOR").DefaultCellStyle.Font = _oFont

                .Columns.Add("PENDENTELOJAOR", "Pendente")
                .Columns("PENDENTELOJAOR").Width = 62
                .Columns("PENDENTELOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PENDENTELOJAOR").ValueType = GetType(Decimal)
                .Columns("PENDENTELOJAOR").DefaultCellStyle.Font = _oFont

                .Columns.Add("ESTOQUEMINIMOLOJAOR", "Mínimo")
                .Columns("ESTOQUEMINIMOLOJAOR").Width = 55
                .Columns("ESTOQUEMINIMOLOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ESTOQUEMINIMOLOJAOR").ValueType = GetType(Decimal)
                .Columns("ESTOQUEMINIMOLOJAOR").DefaultCellStyle.Font = _oFont

                ' The hidden demand columns still receive and hold values for the code. The
                ' visible "Informada"/"Calculada" pair in the grid is the DIA pair added next.
                .Columns.Add("DEMANDAINFORMADALOJAOR", "Informada")
                .Columns("DEMANDAINFORMADALOJAOR").Width = 72
                .Columns("DEMANDAINFORMADALOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDAINFORMADALOJAOR").ValueType = GetType(Decimal)
                .Columns("DEMANDAINFORMADALOJAOR").DefaultCellStyle.Font = _oFont
                .Columns("DEMANDAINFORMADALOJAOR").Visible = False

                .Columns.Add("DEMANDACALCULADALOJAOR", "Calculada")
                .Columns("DEMANDACALCULADALOJAOR").Width = 60
                .Columns("DEMANDACALCULADALOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDACALCULADALOJAOR").ValueType = GetType(Decimal)
                .Columns("DEMANDACALCULADALOJAOR").DefaultCellStyle.Font = _oFont
                .Columns("DEMANDACALCULADALOJAOR").Visible = False

                ' Visible, unlike the hidden pair above, so this and the next column are the
                ' demand figures the user actually sees.
                .Columns.Add("DEMANDAINFORMADADIALOJAOR", "Informada")
                .Columns("DEMANDAINFORMADADIALOJAOR").Width = 65
                .Columns("DEMANDAINFORMADADIALOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDAINFORMADADIALOJAOR").ValueType = GetType(Decimal)
                .Columns("DEMANDAINFORMADADIALOJAOR").DefaultCellStyle.Font = _oFont

                .Columns.Add("DEMANDACALCULADADIALOJAOR", "Calculada")
                .Columns("DEMANDACALCULADADIALOJAOR").Width = 60
                .Columns("DEMANDACALCULADADIALOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDACALCULADADIALOJAOR").ValueType = GetType(Decimal)
                .Columns("DEMANDACALCULADADIALOJAOR").DefaultCellStyle.Font = _oFont

                ' Typed as Date, so it sorts chronologically. The LOJADEST purchase and sale date
                ' columns at the end have no ValueType and sort by whatever object their cells
                ' hold.
                .Columns.Add("ULTIMACOMPRALOJAOR", "Ultima Compra")
                .Columns("ULTIMACOMPRALOJAOR").Width = 65
                .Columns("ULTIMACOMPRALOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ULTIMACOMPRALOJAOR").DefaultCellStyle.Font = _oFont
                .Columns("ULTIMACOMPRALOJAOR").ValueType = GetType(Date)

                .Columns.Add("ULTIMAVENDALOJAOR", "Ultima Venda")
                .Columns("ULTIMAVENDALOJAOR").Width = 65
                .Columns("ULTIMAVENDALOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ULTIMAVENDALOJAOR").DefaultCellStyle.Font = _oFont
                .Columns("ULTIMAVENDALOJAOR").ValueType = GetType(Date)

                ' Hidden column whose header simply repeats its name, since it is never displayed.
                .Columns.Add("PMULOJAOR", "PMULOJAOR")
                .Columns("PMULOJAOR").Width = 70
                .Columns("PMULOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMULOJAOR").ValueType = GetType(Decimal)
                .Columns("PMULOJAOR").Visible = False

                .Columns.Add("EMBALAGEMLOJAOR", "EMBALAGEMLOJAOR")
                .Columns("EMBALAGEMLOJAOR").Width = 70
                .Columns("EMBALAGEMLOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EMBALAGEMLOJAOR").ValueType = GetType(Decimal)
                .Columns("EMBALAGEMLOJAOR").Visible = False

                .Columns.Add("COMPRALOJAOR", "COMPRALOJAOR")
                .Columns("COMPRALOJAOR").Width = 70
                .Columns("COMPRALOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("COMPRALOJAOR").ValueType = GetType(Decimal)
                .Columns("COMPRALOJAOR").Visible = False

                ' QTD_PEDIDO, headed "Transferir", is the last visible numeric column before the
                ' requesting-store column.
                .Columns.Add("QTD_PEDIDO", "Transferir")
                .Columns("QTD_PEDIDO").Width = 63
                .Columns("QTD_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_PEDIDO").ValueType = GetType(Decimal)
                .Columns("QTD_PEDIDO").DefaultCellStyle.Font = _oFont

                .Font = _oFont
                ' GeraRelatorio compares LOJAOR, both in this grid and in _dsLoja, to
                ' "Descarte/Promoção" to decide whether a row is printed.
                .Columns.Add("LOJAOR", "Solicitante")
                .Columns("LOJAOR").Width = 70
                .Columns("LOJAOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .Columns("LOJAOR").DefaultCellStyle.Font = _oFont

                .Columns.Add("EXCESSOLOJADEST", "Excesso")
                .Columns("EXCESSOLOJADEST").Width = 60
                .Columns("EXCESSOLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EXCESSOLOJADEST").ValueType = GetType(Decimal)
                .Columns("EXCESSOLOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("EXCESSOLOJADEST").Visible = False

                .Columns.Add("UNITARIOLOJADEST", "Unitario")
                .Columns("UNITARIOLOJADEST").Width = 60
                .Columns("UNITARIOLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("UNITARIOLOJADEST").ValueType = GetType(Decimal)
                .Columns("UNITARIOLOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("UNITARIOLOJADEST").Visible = False

                .Columns.Add("COMPRALOJADEST", "Compra")
                .Columns("COMPRALOJADEST").Width = 80
                .Columns("COMPRALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("COMPRALOJADEST").ValueType = GetType(Decimal)
                .Columns("COMPRALOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("COMPRALOJADEST").Visible = False

                ' TOTAL and the columns up to PMULOJADEST are hidden, so they only carry per-row
                ' data alongside the visible figures.
                .Columns.Add("TOTAL", "Total")
                .Columns("TOTAL").Width = 100
                .Columns("TOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TOTAL").ValueType = GetType(Decimal)
                .Columns("TOTAL").DefaultCellStyle.Font = _oFont
                .Columns("TOTAL").Visible = False

                .Columns.Add("LINHA", "Linha")
                .Columns("LINHA").Width = 80
                .Columns("LINHA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("LINHA").Visible = False
                .Columns("LINHA").DefaultCellStyle.Font = _oFont

                .Columns.Add("FABRICANTE", "Fabricante")
                .Columns("FABRICANTE").Width = 80
                .Columns("FABRICANTE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("FABRICANTE").Visible = False
                .Columns("FABRICANTE").DefaultCellStyle.Font = _oFont

                .Columns.Add("TRIBUTACAOLOJADEST", "Tributacao")
                .Columns("TRIBUTACAOLOJADEST").Width = 80
                .Columns("TRIBUTACAOLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TRIBUTACAOLOJADEST").Visible = False
                .Columns("TRIBUTACAOLOJADEST").ValueType = GetType(Decimal)
                .Columns("TRIBUTACAOLOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("ATRIBUTO1", "Atributo1")
                .Columns("ATRIBUTO1").Width = 80
                .Columns("ATRIBUTO1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ATRIBUTO1").Visible = False
                .Columns("ATRIBUTO1").DefaultCellStyle.Font = _oFont

                .Columns.Add("ATRIBUTO2", "Atributo2")
                .Columns("ATRIBUTO2").Width = 80
                .Columns("ATRIBUTO2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ATRIBUTO2").Visible = False
                .Columns("ATRIBUTO2").DefaultCellStyle.Font = _oFont

                ' This column and ABCVLRLOJADEST share the header "ABC", and the two RANKING
                ' columns below share "Ranking". They are told apart only by Name.
                .Columns.Add("ABCQTDLOJADEST", "ABC")
                .Columns("ABCQTDLOJADEST").Width = 80
                .Columns("ABCQTDLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ABCQTDLOJADEST").Visible = False
                .Columns("ABCQTDLOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("ABCVLRLOJADEST", "ABC")
                .Columns("ABCVLRLOJADEST").Width = 80
                .Columns("ABCVLRLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ABCVLRLOJADEST").Visible = False
                .Columns("ABCVLRLOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("RANKINGQTDLOJADEST", "Ranking")
                .Columns("RANKINGQTDLOJADEST").Width = 80
                .Columns("RANKINGQTDLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("RANKINGQTDLOJADEST").Visible = False
                .Columns("RANKINGQTDLOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("RANKINGVLRLOJADEST", "Ranking")
                .Columns("RANKINGVLRLOJADEST").Width = 80
                .Columns("RANKINGVLRLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("RANKINGVLRLOJADEST").Visible = False
                .Columns("RANKINGVLRLOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("VALORCOMPRALOJADEST", "Vlr Compra")
                .Columns("VALORCOMPRALOJADEST").Width = 80
                .Columns("VALORCOMPRALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VALORCOMPRALOJADEST").Visible = False
                .Columns("VALORCOMPRALOJADEST").ValueType = GetType(Decimal)
                .Columns("VALORCOMPRALOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("VALORVENDALOJADEST", "Vlr Venda")
                .Columns("VALORVENDALOJADEST").Width = 80
                .Columns("VALORVENDALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VALORVENDALOJADEST").Visible = False
                .Columns("VALORVENDALOJADEST").ValueType = GetType(Decimal)
                .Columns("VALORVENDALOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("TRIBUTADO", "TRIBUTADO")
                .Columns("TRIBUTADO").Width = 80
                .Columns("TRIBUTADO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("TRIBUTADO").Visible = False
                .Columns("TRIBUTADO").DefaultCellStyle.Font = _oFont

                .Columns.Add("SEQ", "SEQ")
                .Columns("SEQ").Width = 80
                .Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("SEQ").Visible = False
                .Columns("SEQ").DefaultCellStyle.Font = _oFont

                .Columns.Add("FALTAS", "FALTAS")
                .Columns("FALTAS").Width = 80
                .Columns("FALTAS").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("FALTAS").Visible = False
                .Columns("FALTAS").DefaultCellStyle.Font = _oFont

                .Columns.Add("PMULOJADEST", "PMU")
                .Columns("PMULOJADEST").Width = 70
                .Columns("PMULOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PMULOJADEST").ValueType = GetType(Decimal)
                .Columns("PMULOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("PMULOJADEST").Visible = False

                ' Inserts the checkbox column built at the top, which places "Sel" between
                ' PMULOJADEST and the DEMANDA...LOJADEST columns.
                .Columns.Add(ColumnCheck)

                .Columns.Add("DEMANDAINFORMADALOJADEST", "Dem. Info.")
                .Columns("DEMANDAINFORMADALOJADEST").Width = 70
                .Columns("DEMANDAINFORMADALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDAINFORMADALOJADEST").ValueType = GetType(Decimal)
                .Columns("DEMANDAINFORMADALOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("DEMANDAINFORMADALOJADEST").Visible = False

                .Columns.Add("DEMANDACALCULADALOJADEST", "Dem. Calc.")
                .Columns("DEMANDACALCULADALOJADEST").Width = 70
                .Columns("DEMANDACALCULADALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDACALCULADALOJADEST").ValueType = GetType(Decimal)
                .Columns("DEMANDACALCULADALOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("DEMANDACALCULADALOJADEST").Visible = False

                .Columns.Add("DEMANDAINFORMADADIALOJADEST", "Dem. Info. Dia")
                .Columns("DEMANDAINFORMADADIALOJADEST").Width = 70
                .Columns("DEMANDAINFORMADADIALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDAINFORMADADIALOJADEST").ValueType = GetType(Decimal)
                .Columns("DEMANDAINFORMADADIALOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("DEMANDAINFORMADADIALOJADEST").Visible = False

                .Columns.Add("DEMANDACALCULADADIALOJADEST", "Dem. Calc. Dia")
                .Columns("DEMANDACALCULADADIALOJADEST").Width = 70
                .Columns("DEMANDACALCULADADIALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("DEMANDACALCULADADIALOJADEST").ValueType = GetType(Decimal)
                .Columns("DEMANDACALCULADADIALOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("DEMANDACALCULADADIALOJADEST").Visible = False
                .Font = _oFont
                ' The destination-store columns from here to the end are all hidden.
                ' ESTOQUELOJADEST sets no cell font of its own.
                .Columns.Add("LOJADEST", "LojaDestino")
                .Columns("LOJADEST").Width = 60
                .Columns("LOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .Columns("LOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("LOJADEST").Visible = False

                .Columns.Add("ESTOQUELOJADEST", "Estoque")
                .Columns("ESTOQUELOJADEST").Width = 70
                .Columns("ESTOQUELOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ESTOQUELOJADEST").ValueType = GetType(Decimal)
                .Columns("ESTOQUELOJADEST").Visible = False


                .Columns.Add("PENDENTELOJADEST", "Pendente")
                .Columns("PENDENTELOJADEST").Width = 60
                .Columns("PENDENTELOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PENDENTELOJADEST").ValueType = GetType(Decimal)
                .Columns("PENDENTELOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("PENDENTELOJADEST").Visible = False

                .Columns.Add("MARGEMLOJADEST", "Margem")
                .Columns("MARGEMLOJADEST").Width = 80
                .Columns("MARGEMLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("MARGEMLOJADEST").Visible = False
                .Columns("MARGEMLOJADEST").ValueType = GetType(Decimal)
                .Columns("MARGEMLOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("EMBALAGEMLOJADEST", "Embalagem")
                .Columns("EMBALAGEMLOJADEST").Width = 80
                .Columns("EMBALAGEMLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("EMBALAGEMLOJADEST").Visible = False
                .Columns("EMBALAGEMLOJADEST").ValueType = GetType(Decimal)
                .Columns("EMBALAGEMLOJADEST").DefaultCellStyle.Font = _oFont

                .Columns.Add("ESTOQUEMINIMOLOJADEST", "Estoq. Min")
                .Columns("ESTOQUEMINIMOLOJADEST").Width = 70
                .Columns("ESTOQUEMINIMOLOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ESTOQUEMINIMOLOJADEST").ValueType = GetType(Decimal)
                .Columns("ESTOQUEMINIMOLOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("ESTOQUEMINIMOLOJADEST").Visible = False


                .Columns.Add("ULTIMACOMPRALOJADEST", "Ultima Compra")
                .Columns("ULTIMACOMPRALOJADEST").Width = 80
                .Columns("ULTIMACOMPRALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ULTIMACOMPRALOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("ULTIMACOMPRALOJADEST").Visible = False

                .Columns.Add("ULTIMAVENDALOJADEST", "Ultima Venda")
                .Columns("ULTIMAVENDALOJADEST").Width = 80
                .Columns("ULTIMAVENDALOJADEST").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("ULTIMAVENDALOJADEST").DefaultCellStyle.Font = _oFont
                .Columns("ULTIMAVENDALOJADEST").Visible = False
            End With
        Catch ex As Exception
            ' The form is passed as owner so the error dialog stays in front of it.
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Eventos"
    ''' <summary>
    ''' Runs before the form is first displayed. _dsSelecao is recreated on each load, so selections
    ''' from an earlier load are not kept.
    ''' </summary>
    Private Sub FormTrans001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New System.Data.DataTable
        Try
            _dsSelecao = New System.Data.DataSet
            ' The shared connection is attached before Carrega is called, so it is already in
            ' place for whatever Carrega runs through _oComando.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            Carrega()
        Catch ex As Exception
            ' A failure here only shows a message. Shown still fires afterwards and then checks
            ' _dsLoja.
            MessageBox.Show(ex.Message, "Erro FormTrans001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shown fires after Load has finished and the form is first displayed, so _dsLoja is expected
    ''' to have been filled by Carrega. Only table 0 is tested. If table 0 exists with 0 rows, the
    ''' form closes even if later tables have rows.
    ''' </summary>
    Private Sub FormTrans001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            If _dsLoja.Tables.Count > 0 AndAlso _dsLoja.Tables(0).Rows.Count > 0 Then
                ' The grid is filled before PreencheCampos(True, 0) so the fields can be populated
                ' from the first store's data.
                AlimentaGrid(0, False, Me.TransferirTextBox, -1)
                PreencheCampos(True, 0)
                ' Select followed by SelectAll puts focus in the transfer box with its whole text
                ' highlighted, so the first keystroke replaces the value.
                TransferirTextBox.Select()
                TransferirTextBox.SelectAll()
            Else
                ' The form is hidden before the message so an empty form is not shown behind the
                ' dialog, and Sair is called only after the user dismisses it.
                Me.Hide()
                MessageBox.Show(Me, "Não Há Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormTrans001_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' When bTodas is True, one report per table in _dsLoja is printed, with each table matched to
    ''' the tab page of the same index. When bTodas is False, one report is built from the rows
    ''' currently in the grid. When bDescarte is False, rows whose LOJAOR is "Descarte/Promoção" are
    ''' skipped. For each kept row, AlimentaVariaveis loads that row, and AlimentaString(False, ...)
    ''' appends it to sRelAux. AlimentaString(True, ...) produces the header placed before those
    ''' lines.
    ''' </summary>
    Private Sub GeraRelatorio(ByVal bDescarte As Boolean, ByVal bTodas As Boolean)
        Dim sRelAux As New String(String.Empty)
        Dim sRelatorio As New String(String.Empty)
        Try
            ' _sData is refreshed from the company's DTA_FATURAMENTO, formatted by _oData.DToC,
            ' before any report text is built.
            _sData = _oData.DToC(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
            If bTodas Then
                For i = 0 To _dsLoja.Tables.Count - 1
                    With _strRel
                        ' Tab 0 uses the form's own labels. Every other tab looks up its labels by
                        ' the names "DiasLabel" and "DscLojaLabel" in that tab's Controls. If a
                        ' tab lacks one, the lookup yields Nothing and the resulting exception
                        ' ends the whole run in the Catch.
                        If i > 0 Then
                            .sDias = LojaTabControl.TabPages.Item(i).Controls("DiasLabel").Text
                            .sDscLoja = LojaTabControl.TabPages.Item(i).Controls("DscLojaLabel").Text
                        Else
                            .sDias = DiasLabel.Text.Trim
                            .sDscLoja = DscLojaLabel.Text.Trim
                        End If
                        ' Reset for each table so one store's report holds only that store's rows.
                        sRelAux = String.Empty
                        For j As Integer = 0 To _dsLoja.Tables.Item(i).Rows.Count - 1
                            If bDescarte Then
                                ' The row index j and table index i are passed together, so in
                                ' this mode rows come from _dsLoja table i rather than from the
                                ' grid.
                                AlimentaVariaveis(bTodas, j, i)
                                AlimentaString(False, sRelAux, 0)
                            Else
                                ' ToString is used so a DBNull LOJAOR becomes an empty string,
                                ' which does not match, so that row is printed.
                                If Not _dsLoja.Tables.Item(i).Rows(j).Item("LOJAOR").ToString = "Descarte/Promoção" Then
                                    AlimentaVariaveis(bTodas, j, i)
                                    AlimentaString(False, sRelAux, 0)
                                End If
                            End If
                        Next
                        ' A header is built and printed only when at least one row produced text.
                        ' For example, a table whose only rows are "Descarte/Promoção", printed
                        ' with bDescarte False, produces no report.
                        If Not sRelAux = String.Empty Then
                            ' sRelatorio is cleared before the header so the previous store's text
                            ' is not printed again.
                            sRelatorio = String.Empty
                            AlimentaString(True, sRelatorio, 0)
                            sRelatorio = sRelatorio + sRelAux
                            Imprimir(sRelatorio)
                        End If
                    End With
                Next
            Else
                With _strRel
                    .sDias = DiasLabel.Text.Trim
                    .sDscLoja = DscLojaLabel.Text.Trim
                    ' This mode reads from the grid, which reflects what the user currently sees
                    ' and has edited, and it always passes table index 0.
                    For i = 0 To ProdutosDataGridView.Rows.Count - 1
                        If Not bDescarte Then
                            ' The cell Value is compared as an object to the string, so only a
                            ' cell holding exactly "Descarte/Promoção" is excluded.
                            If ProdutosDataGridView.Rows(i).Cells("LOJAOR").Value <> "Descarte/Promoção" Then
                                AlimentaVariaveis(bTodas, i, 0)
                                AlimentaString(False, sRelAux, 0)
                            End If
                        ElseIf bDescarte Then
                            AlimentaVariaveis(bTodas, i, 0)
                            AlimentaString(False, sRelAux, 0)
                        End If
                    Next
                    ' As in the per-table branch, the header is prepended only when the row text
                    ' is not empty. The report is then printed once.
                    If Not sRelAux = String.Empty Then
                        AlimentaString(True, sRelatorio, 0)
                        sRelatorio = sRelatorio + sRelAux
                        Imprimir(sRelatorio)
                    End If
                End With
            End If
            ' sRelatorio is filled only when something was printed, and after that it is never
            ' emptied. For example, if store 1 prints and store 2 has no rows, sRelatorio still
            ' holds store 1's text, so this message appears only when no report was printed at
            ' all.
            If sRelatorio = String.Empty Then
                MessageBox.Show(Me, "Não Há Informação Para Gerar Relatório !", vbCrLf + "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The form is shown again after the printing attempt, whether or not anything printed.
            ' If an exception was caught first, this call is skipped.
            Me.Show()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GeraRelatorio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
