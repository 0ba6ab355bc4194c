' Lets the user reprice a list of products in a grid and save the new prices, either immediately
' or as future-dated price records. The grid is filled at load from the SQL in _sSelecao, or one
' product at a time through the search box. New purchase cost, margin and sale price are worked
' out per row as the user types, or for all rows at once from a typed value or percentage
' (Mudanca). F12 chooses AtuValor for an immediate update or PrecoVal for a later date, once per
' store when multi-store is on, and adds a history record for each product. Hidden grid columns
' keep the values read from the database, the fixed-margin flag and the package size, and Habilita
' switches which controls are active in each mode.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Text
Imports Conexao
Imports Auxiliares
Imports Almevik

Public Class FormPre002
    Inherits Form
    ''' <summary>
    ''' Column indexes into ProdutosDataGridView. They must match the order in which Desenhar adds
    ''' columns and the order of the values passed to Rows.Add in AdicionaProd and VerificaSelecao.
    ''' Moving or inserting a member shifts every cell access made through this enum.
    ''' </summary>
    Enum Colunas
        Codigo = 0
        Descricao = 1
        Estoque = 2
        Embalagem = 3
        Compra = 4
        Margem = 5
        Venda = 6
        Data = 7
        Altera = 8
        Fabricante = 9
        Linha = 10
        Atributo1 = 11
        Atributo2 = 12
        Pmu = 13
        VendaAnt = 14
        CompraAnt = 15
        Endereco = 16
        Validade = 17
        Seq = 18
        Fator = 19
        Check = 20
        Indice = 21
        Fixa = 22
        Tecnico = 23
        Grupo = 24
        MargemAnt = 25 '17/09/2020
        Duracao = 26 '03/02/2021
        QtdInfo = 27 '03/02/2021
        UnidadeMedida = 28 '10/02/2021
        Observacao = 29 '11/02/2021
    End Enum
    ''' <summary>
    ''' Runs every SQL read and write on this screen, always through _oComando.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' One command object shared by loading, searching and saving. Each caller overwrites
    ''' CommandText before using it, so nothing may rely on text left behind by an earlier call.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Progress popup. Several methods replace it with a new instance and close it through
    ''' FechaShow, usually in a Finally block.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Confirmation dialog that lists the stores to be changed before a multi-store save. Its
    ''' bResult decides whether the save goes ahead.
    ''' </summary>
    Private _frmInfo As New FormInfo
    ''' <summary>
    ''' Rows returned by the last product search (PesquisaProduto) or preset load.
    ''' </summary>
    Private _dtProduto As New DataTable
    ''' <summary>
    ''' The product picked by PesquisaProduto. Existe("A") compares against it and AdicionaProd
    ''' reads from it, so both must run after a search has set it.
    ''' </summary>
    Private _drProd As DataRow
    ''' <summary>
    ''' Picker shown when a search returns more than one product.
    ''' </summary>
    Private _oBrowser As New FormbrowsePrd
    ''' <summary>
    ''' True once a keypress has changed a price cell. While it is False, the next keypress replaces
    ''' the whole cell text. While it is True, the next key is inserted at _iPosicao, and
    ''' CellValidated recalculates the row only when the flag is set.
    ''' </summary>
    Private _bSel As Boolean
    ''' <summary>
    ''' Caret position saved between keypresses, because ProdutosDataGridView_KeyPress builds a new
    ''' TextBox for every key.
    ''' </summary>
    Private _iPosicao As Integer = 0
    ''' <summary>
    ''' Source of the store codes (arrCodLojas) and store names (arrDscLojas) that F12 uses for a
    ''' multi-store save.
    ''' </summary>
    Public _frmLoja As New FormLoja
    ''' <summary>
    ''' SQL text run at load by VerificaSelecao to prefill the grid. When it is empty, the screen
    ''' starts with an empty grid.
    ''' </summary>
    Public _sSelecao As String = New [String]("")
    ''' <summary>
    ''' Date helper used to turn the billing date and the typed validity date into the text and date
    ''' values the SQL builders expect.
    ''' </summary>
    Private _oData As New Auxiliares.Data

#Region "Radio Button"
    ''' <summary>
    ''' Shared CheckedChanged handler for the three field radios (Compra, Venda, Margem).
    ''' </summary>
    Private Sub CompraRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CompraRadioButton.CheckedChanged, VendaRadioButton.CheckedChanged, MargemRadioButton.CheckedChanged
        Try
            ' Any call that passes the shared EventArgs.Empty instance is ignored. Calls made from
            ' inside this class pass New EventArgs so they get past this guard.
            If e Is EventArgs.Empty Then
                Return
            End If
            ' Hands over to the Click logic so that a change of check and a click behave the same
            ' way.
            CompraRadioButton_Click(sender, New EventArgs)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CompraRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' In individual mode, picking a field is overridden: Compra is forced and per-row editing is
    ''' restarted. In the bulk modes, focus moves to ValorTextBox with its text selected, so the
    ''' next typed value replaces the old one.
    ''' </summary>
    Private Sub CompraRadioButton_Click(sender As Object, e As EventArgs) Handles CompraRadioButton.Click, VendaRadioButton.Click, MargemRadioButton.Click
        Try
            ' Same EventArgs.Empty guard as in the CheckedChanged handler; internal callers pass a
            ' new instance.
            If e Is EventArgs.Empty Then
                Return
            End If
            If IndividualRadioButton.Checked AndAlso IndividualRadioButton.Enabled = True Then
                ' Individual editing always starts on the Compra cell, so the field radio is kept
                ' on Compra to match.
                CompraRadioButton.Checked = True
                IndividualRadioButton_Click(sender, New EventArgs)
            Else
                ValorTextBox.Select()
                ValorTextBox.SelectAll()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CompraRadioButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub IndividualRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles IndividualRadioButton.CheckedChanged
        Try
            If e Is EventArgs.Empty Then
                Return
            End If
            IndividualRadioButton_Click(sender, New EventArgs)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IndividualRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Switches to per-row editing. The grid is enabled for browsing, and then the bulk-change
    ''' panels and value inputs are disabled. Both Habilita calls leave the grid enabled, and their
    ''' order decides the final state of the F buttons and the search box.
    ''' </summary>
    Private Sub IndividualRadioButton_Click(sender As Object, e As EventArgs) Handles IndividualRadioButton.Click
        Try
            If e Is EventArgs.Empty Then
                Return
            End If
            If IndividualRadioButton.Checked AndAlso IndividualRadioButton.Enabled = True Then
                Habilita("B", True)
                ' WhiteSmoke marks F2 and F3 as not toggled; Gainsboro is used elsewhere for the
                ' toggled look.
                F2Button.BackColor = Color.WhiteSmoke
                F3Button.BackColor = Color.WhiteSmoke
                ' Rows(0) exists only when the grid has rows. With an empty grid, focus and cursor
                ' are left unchanged.
                If ProdutosDataGridView.Rows.Count > 0 Then
                    ProdutosDataGridView.Select()
                    ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(0).Cells(Colunas.Compra)
                End If
                Habilita("C", False)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IndividualRadioButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Funções"
    ''' <summary>
    ''' Appends the product held in _drProd as a new grid row, with values in the same order as
    ''' Colunas. The *Ant and database-value columns get the current database prices so later edits
    ''' can be compared with them and logged. Altera starts at 0, and Check starts at True so
    ''' AtuValor includes the added product. Seq is RowCount + 1, evaluated before the row is added.
    ''' Does nothing when _drProd is Nothing.
    ''' </summary>
    Private Sub AdicionaProd()
        Dim blEnable As Boolean = False
        Try
            If Not _drProd Is Nothing Then
                With _drProd
                    ' Rows are added with the grid enabled. blEnable records that this method
                    ' changed it, so Finally can put the grid back to disabled even when the Add
                    ' fails.
                    If ProdutosDataGridView.Enabled = False Then
                        blEnable = True
                        ProdutosDataGridView.Enabled = True
                    End If
                    ProdutoTextBox.Text = .Item("DSC_PRODUTO").ToString
                    ' Quantities are rounded to iCasasQtd decimals, money to iCasasVlr and margin
                    ' to 4 before conversion to Decimal, matching the Decimal ValueType Desenhar
                    ' gives those columns.
                    ProdutosDataGridView.Rows.Add(.Item("COD_PRODUTO").ToString,
                                                    .Item("DSC_PRODUTO").ToString,
                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("QTA_ESTOQUE"), iCasasQtd, True)),
                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("QTA_EMBALAGEM"), iCasasQtd, True)),
                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("VALOR_COMPRA"), iCasasVlr, True)),
                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("PER_MARGEM"), 4, True)),
                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr, True)),
                                                    .Item("DTA_VALIDADE"),
                                                    Convert.ToDecimal("0,00"), 'Altera
                                                    .Item("DSC_FANTASIA").ToString,
                                                    .Item("DSC_LINHA_PRODUTO").ToString,
                                                    .Item("DSC_ATRIBUTO_1").ToString,
                                                    .Item("DSC_ATRIBUTO_2").ToString,
                                                    publicas.objAUX.FormatDec(.Item("VALOR_PMU"), iCasasVlr, True),
                                                    publicas.objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr, True),
                                                    publicas.objAUX.FormatDec(.Item("VALOR_COMPRA"), iCasasVlr, True),
                                                    .Item("DSC_ENDERECO_PRODUTO"),
                                                    .Item("DTA_VALIDADE"),
                                                    ProdutosDataGridView.RowCount + 1,
                                                    publicas.objAUX.FormatDec(.Item("PER_CONVERSOR"), 2, True),
                                                    True,
                                                    Nothing,
                                                    .Item("FLG_MARGEM").ToString,
                                                    .Item("DSC_TECNICO").ToString,
                                                    .Item("DSC_GRUPO_PRODUTO").ToString.ToUpper,
                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("PER_MARGEM"), 4, True)),
                                                    .Item("QTD_DURACAO"),
                                                    .Item("QTA_INFO"),
                                                    .Item("DSC_UNIDADE_MEDIDA").ToString.Trim,
                                                    .Item("DSC_OBSERVACAO").ToString.Trim)
                End With

                ' Selects the new row and puts the cursor on its Compra cell, so the user can type
                ' the new cost straight away.
                ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Selected = True
                ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(ProdutosDataGridView.RowCount - 1).Cells(Colunas.Compra)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AdicionaProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If blEnable Then
                ProdutosDataGridView.Enabled = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Immediate price change for one store. For each checked row it adds three pieces of SQL text
    ''' to _oComando: the price update, a promotion value and a history record. The text is sent
    ''' every 100 rows and again at the last row, and the function returns the result of the last
    ''' send. It stays False if nothing was sent. When a checked row has a sale price, margin or
    ''' cost of zero or less, a message is shown, the row is unchecked, the cursor moves to the bad
    ''' cell and the function jumps to Sair with the value AtuValor holds at that point.
    ''' </summary>
    Private Function AtuValor(sEmpresa As String) As Boolean '11/02/2021
        Dim sHistorica As New String("")
        Dim sHora As New String("")
        Dim dVlrPromo As Decimal

        Try
            AtuValor = False
            _oComando.CommandText = ""
            '11/02/2021 
            sHora = _oData.DToS(publicas.drEmpresa.Item("DTA_FATURAMENTO"))
            ' sHora is the store's billing date turned into text by DToS, and it is stamped on
            ' every history record. The loop below visits every row, checked or not, so the
            ' progress count and the batch boundaries count unchecked rows too.
            For iCont As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                _oMsg.lblMSG.Text = iCont + 1 & " De " & ProdutosDataGridView.Rows.Count
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                With ProdutosDataGridView.Rows(iCont)
                    ' Only checked rows are written. The Check column is set by the user (F5/F6)
                    ' or automatically when a row's sale price changes.
                    If CBool(.Cells(Colunas.Check).Value) Then
                        If .Cells(Colunas.Venda).Value <= 0 Then
                            MessageBox.Show(Me, "Valor de Venda Inválido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Venda)
                            .Cells(Colunas.Check).Value = False
                            GoTo Sair
                        End If
                        If .Cells(Colunas.Margem).Value <= 0 Then
                            MessageBox.Show(Me, "Valor de Margem Inválido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Margem)
                            .Cells(Colunas.Check).Value = False
                            GoTo Sair
                        End If
                        If .Cells(Colunas.Compra).Value <= 0 Then
                            MessageBox.Show(Me, "Valor de Compra Inválido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Compra)
                            .Cells(Colunas.Check).Value = False
                            GoTo Sair
                        End If

                        ' The price update receives the code, store, cost, sale price, margin,
                        ' package size and conversion factor of the row.
                        _oComando.CommandText &= StringConexao.Update_Preco(.Cells(Colunas.Codigo).Value, sEmpresa, .Cells(Colunas.Compra).Value, .Cells(Colunas.Venda).Value, .Cells(Colunas.Margem).Value, .Cells(Colunas.Embalagem).Value, .Cells(Colunas.Fator).Value) & vbCrLf
                        'Atualização de vlr_preco_promocao
                        If .Cells(Colunas.Fixa).Value = "N" Then
                            ' Promotion value is the percentage rise in cost. It is computed only
                            ' when the margin is not fixed (Fixa "N"), the previous cost is above
                            ' zero and the cost went up; otherwise it is 0. Example: CompraAnt
                            ' 10.00 and Compra 12.50 give 12.50*100/10.00 = 125, minus 100 =
                            ' 25.00. A lower cost gives 0.
                            If .Cells(Colunas.Compra).Value <> .Cells(Colunas.CompraAnt).Value Then
                                If .Cells(Colunas.CompraAnt).Value > 0 AndAlso .Cells(Colunas.Compra).Value > .Cells(Colunas.CompraAnt).Value Then
                                    dVlrPromo = publicas.objAUX.FormatDec((((.Cells(Colunas.Compra).Value * 100) / .Cells(Colunas.CompraAnt).Value) - 100), 2, True)
                                Else
                                    dVlrPromo = 0
                                End If
                            Else
                                dVlrPromo = 0
                            End If
                        Else
                            dVlrPromo = 0
                        End If

                        ' The promotion SQL is built with the shared connection and the
                        ' percentage, and is added to the same batch as the price update.
                        _oComando.CommandText &= ProPublicas.AtualizaPromocao(.Cells(Colunas.Codigo).Value, sEmpresa, _oComando.GenericConnection, dVlrPromo) & vbCrLf
                        sHistorica = String.Empty
                        ' History text records old and new cost, margin and sale price, plus the
                        ' package size and Fixa flag, for example "COMPRA 10 POR 12,5 MARGEM 50
                        ' POR 20 VENDA 15 POR 15 ...".
                        sHistorica &= "COMPRA " & .Cells(Colunas.CompraAnt).Value & " POR " & .Cells(Colunas.Compra).Value & " "
                        sHistorica &= "MARGEM " & .Cells(Colunas.MargemAnt).Value & " POR " & .Cells(Colunas.Margem).Value & " " '09/03/2021
                        sHistorica &= "VENDA " & .Cells(Colunas.VendaAnt).Value & " POR " & .Cells(Colunas.Venda).Value & " "
                        sHistorica &= "EMBALAGEM " & .Cells(Colunas.Embalagem).Value & " "
                        sHistorica &= "FIXA " & .Cells(Colunas.Fixa).Value & " "
                        _oComando.CommandText &= StringConexao.INSERT_OCORRENCIA(sHistorica, sHora, sEmpresa, "1", .Cells(Colunas.Codigo).Value, sUser) & vbCrLf
                    End If
                End With
                ' Sends the batch at indexes 100, 200 and so on; index 0 is excluded. The ElseIf
                ' handles the last row. When the last index is itself a multiple of 100, the first
                ' branch sends it. With 201 rows, batches go out at index 100 and at index 200,
                ' and 200 is also the last row.
                If iCont > 0 AndAlso iCont Mod 100 = 0 Then '21/09/2020
                    _oMsg.lblMSG.Text = "Enviando..."
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    If _oComando.CommandText <> String.Empty Then
                        ' The result of the send becomes the function result, so with several
                        ' batches only the last one decides what F12 sees.
                        AtuValor = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)
                        _oComando.CommandText = String.Empty
                    End If
                ElseIf iCont = ProdutosDataGridView.Rows.Count - 1 Then
                    _oMsg.lblMSG.Text = "Enviando..."
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    If _oComando.CommandText <> String.Empty Then 'FINALIZANDO
                        AtuValor = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, False, True)
                    End If
                End If
            Next
        Catch ex As Exception
            ' Adds the method name and passes the error up; F12Button_Click shows it.
            Throw New Exception("AtuValor -" & vbCrLf & ex.Message)
        End Try
' Target of the validation jumps. The remaining rows are skipped, and so is any batch not yet
' sent.
Sair:
    End Function

    ''' <summary>
    ''' Rebuilds every grid column in Colunas order and sets fonts, widths and alignment. Columns
    ''' given a Decimal ValueType are converted back to Decimal by CellValidated after editing, so
    ''' text typed into them does not stay as strings. Only Código, Descrição, Estoque, Emb.,
    ''' Compra, Margem, Venda, % and the check column stay visible.
    ''' </summary>
    Private Sub Desenhar()
        ' The checkbox column named "Check" becomes index 20 (Colunas.Check). It is created here
        ' and added in sequence further down.
        Dim oColunaPro As New DataGridViewCheckBoxColumn
        Dim oFont As New Font("Arial", 8, FontStyle.Bold)
        Try
            oColunaPro.Name = "Check"
            oColunaPro.HeaderText = ""
            With oColunaPro
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .TrueValue = True
                .FalseValue = False
                .Width = 40
            End With
            ProdutosDataGridView.DefaultCellStyle.Font = oFont
            ProdutosDataGridView.ColumnHeadersDefaultCellStyle.Font = oFont
            ProdutosDataGridView.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            ProdutosDataGridView.RowHeadersDefaultCellStyle.Font = oFont
            ProdutosDataGridView.RowsDefaultCellStyle.Font = oFont

            ProdutosDataGridView.DefaultCellStyle.Font = oFont
            With ProdutosDataGridView
                ' Clearing first lets Desenhar run on a grid that already has columns without
                ' duplicating them.
                .Columns.Clear()
                .Columns.Add("CODIGO", "Código") '0
                .Columns("CODIGO").Width = 90
                .Columns.Add("DESCRICAO", "Descrição") '1
                .Columns("DESCRICAO").Width = 210
                .Columns.Add("ESTOQUE", "Estoque") '2
                .Columns("ESTOQUE").Width = 70
                .Columns("ESTOQUE").ValueType = GetType(Decimal)
                .Columns("ESTOQUE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("EMBALAGEM", "Emb.") '3
                .Columns("EMBALAGEM").Width = 60
                .Columns("EMBALAGEM").ValueType = GetType(Decimal)
                .Columns("EMBALAGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("COMPRA", "Compra") '4 
                .Columns("COMPRA").Width = 70
                .Columns("COMPRA").ValueType = GetType(Decimal)
                .Columns("COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("MARGEM", "Margem") '5
                .Columns("MARGEM").Width = 80
                .Columns("MARGEM").ValueType = GetType(Decimal)
                .Columns("MARGEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("VENDA", "Venda") '6
                .Columns("VENDA").Width = 70
                .Columns("VENDA").ValueType = GetType(Decimal)
                .Columns("VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("DATA", "Data") '7
                .Columns("DATA").Width = 80
                .Columns("DATA").Visible = False '10/02/2021
                .Columns.Add("ALTERA", "%") '8
                .Columns("ALTERA").Width = 60
                .Columns("ALTERA").ValueType = GetType(Decimal)
                .Columns("ALTERA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("FABRICANTE", "Fabricante") '9
                .Columns("FABRICANTE").Visible = False
                .Columns.Add("LINHA", "Linha") '10
                .Columns("LINHA").Visible = False
                .Columns.Add("ATRIBUTO1", "Atributo1") '11
                .Columns("ATRIBUTO1").Visible = False
                .Columns.Add("ATRIBUTO2", "Atributo2") '12
                .Columns("ATRIBUTO2").Visible = False
                .Columns.Add("PMU", "Pmu") '13
                .Columns("PMU").Visible = False
                .Columns("PMU").ValueType = GetType(Decimal)
                .Columns("PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' VLRVENDA, VLRCOMPRA and PERMARGEM hold the values read from the database.
                ' Mudanca reads them by these names in index mode, so renaming them breaks bulk
                ' percentage changes.
                .Columns.Add("VLRVENDA", "VendaBanco") '14
                .Columns("VLRVENDA").Visible = False
                .Columns("VLRVENDA").ValueType = GetType(Decimal)
                .Columns("VLRVENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("VLRCOMPRA", "CompraBanco") '15
                .Columns("VLRCOMPRA").Visible = False
                .Columns("VLRCOMPRA").ValueType = GetType(Decimal)
                .Columns("VLRCOMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("ENDERECO", "Endereco") '16
                .Columns("ENDERECO").Visible = False
                .Columns.Add("VALIDADE", "Validade") '17
                .Columns("VALIDADE").Visible = False
                .Columns.Add("SEQ", "Entrada") '18 
                .Columns("SEQ").Visible = False
                .Columns("SEQ").ValueType = GetType(Integer)
                .Columns("SEQ").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns.Add("FATOR", "Fator") '19
                .Columns("FATOR").Visible = False
                .Columns("FATOR").ValueType = GetType(Decimal)
                .Columns("FATOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' Must be added at exactly this point so the checkbox lands on index 20.
                .Columns.Add(oColunaPro) '20
                .Columns.Add("INDICE", "INDICE") '21
                .Columns("INDICE").Visible = False
                .Columns.Add("FIXA", "FIXA") '22
                .Columns("FIXA").Visible = False
                .Columns.Add("TECNICO", "TECNICO") '23
                .Columns("TECNICO").Visible = False
                .Columns.Add("DSC_GRUPO_PRODUTO", "DSC_GRUPO_PRODUTO") '24
                .Columns("DSC_GRUPO_PRODUTO").Visible = False
                .Columns.Add("PERMARGEM", "PERMARGEM") '25
                .Columns("PERMARGEM").Visible = False
                .Columns("PERMARGEM").ValueType = GetType(Decimal)
                .Columns.Add("QTD_DURACAO", "QTD_DURACAO") '26 03/02/2021

                .Columns("QTD_DURACAO").Visible = False
                .Columns.Add("QTA_INFO", "QTA_INFO") '27 03/02/2021
                .Columns("QTA_INFO").Visible = False
                .Columns.Add("DSC_UNIDADE_MEDIDA", "DSC_UNIDADE_MEDIDA") '28 10/02/2021
                .Columns("DSC_UNIDADE_MEDIDA").Visible = False
                .Columns.Add("DSC_OBSERVACAO", "DSC_OBSERVACAO") '29 11/02/2021 
                .Columns("DSC_OBSERVACAO").Visible = False
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether a product code is already in the grid, so the same product cannot be added
    ''' twice. "A" compares the code of _drProd with every row. "B" compares the given sCodProd and
    ''' returns False when it is empty. Any other type returns False. Errors are shown and also give
    ''' False.
    ''' </summary>
    Private Function Existe(ByVal sTipo As String, ByVal sCodProd As String) As Boolean
        Try
            Existe = False
            Select Case sTipo
                Case "A"
                    If ProdutosDataGridView.Rows.Count > 0 Then
                        For iCont As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                            ' Late-bound object comparison; the first match stops the scan.
                            If _drProd.Item("COD_PRODUTO") = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Codigo).Value Then
                                Existe = True
                                Exit For
                            End If
                        Next
                    End If
                Case "B"
                    If sCodProd <> String.Empty Then
                        For iCont As Integer = 0 To ProdutosDataGridView.RowCount - 1
                            If ProdutosDataGridView.Rows(iCont).Cells(Colunas.Codigo).Value = sCodProd Then
                                Existe = True
                                Exit For
                            End If
                        Next
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Existe", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Existe = False
        End Try
    End Function

    ''' <summary>
    ''' Binds the shared command to the global connection, shows a wait popup, builds the columns
    ''' and loads the preset selection. With rows, mode A False disables the bulk inputs and search
    ''' box and enables the grid. Without rows, mode D False disables the panels and the grid and
    ''' focus goes to the search box.
    ''' </summary>
    Private Sub FormPre002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtEmpresa As New DataTable
        Dim sHora As String = String.Empty
        Try
            _oComando.Connection = Conexao.GenericCommand.GenericConnection

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = " Aguarde..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            Desenhar()
            VerificaSelecao()
            If ProdutosDataGridView.Rows.Count > 0 Then
                Habilita("A", False)
                ProdutosDataGridView.Select()
                ProdutoTextBox.Focus()
                ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(0).Cells(Colunas.Compra)
            Else
                Habilita("D", False)
                ProdutoTextBox.HideSelection = False
                ProdutoTextBox.Select()
                ProdutoTextBox.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Closes whichever popup _oMsg refers to at this point. VerificaSelecao may have
            ' replaced it with its own instance.
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once the form is visible. DoEvents lets pending window messages be processed before
    ''' focus is moved. When rows were preloaded, F2 is simulated so the screen starts in its
    ''' toggled field-selection state rather than in the grid.
    ''' </summary>
    Private Sub FormPre002_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Try
            TabWindows()
            Application.DoEvents()
            IndividualRadioButton.Focus()
            IndividualRadioButton.Select()
            If ProdutosDataGridView.Rows.Count > 0 Then
                F2Button_Click(sender, New EventArgs)
            Else
                ProdutoTextBox.Select()
            End If

            Application.DoEvents()
            IndividualRadioButton.Select()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the screen between its modes. "A" (new) turns the value inputs and search box on or
    ''' off and the grid the other way. "B" (browse) turns the grid and F2/F7/F12 one way and the
    ''' search box the other. "C" (product) turns the value inputs one way and the grid and
    ''' F3/F7/F12 the other. "D" (empty) turns inputs and grid the same way. After any mode, F5 and
    ''' F6 follow the grid's enabled state, because marking needs the grid. An unknown letter only
    ''' resyncs F5 and F6.
    ''' </summary>
    Private Sub Habilita(ByVal sTipo As String, ByVal bBotao As Boolean)
        Try
            Select Case sTipo.ToUpper
                Case "A" 'Novo
                    TipoPanel.Enabled = bBotao
                    CampoPanel.Enabled = bBotao
                    ValorTextBox.Enabled = bBotao
                    ValidadeMaskedTextBox.Enabled = bBotao
                    ProdutoTextBox.Enabled = bBotao
                    ProdutosDataGridView.Enabled = Not bBotao
                Case "B" 'Browse
                    ProdutosDataGridView.Enabled = bBotao
                    ProdutoTextBox.Enabled = Not bBotao
                    F2Button.Enabled = bBotao
                    F7Button.Enabled = bBotao
                    F12Button.Enabled = bBotao
                Case "C" 'Produto
                    TipoPanel.Enabled = bBotao
                    CampoPanel.Enabled = bBotao
                    ValorTextBox.Enabled = bBotao
                    ValidadeMaskedTextBox.Enabled = bBotao

                    ProdutosDataGridView.Enabled = Not bBotao
                    F3Button.Enabled = Not bBotao
                    F7Button.Enabled = Not bBotao
                    F12Button.Enabled = Not bBotao
                Case "D" 'Vazio
                    TipoPanel.Enabled = bBotao
                    CampoPanel.Enabled = bBotao
                    ValorTextBox.Enabled = bBotao
                    ValidadeMaskedTextBox.Enabled = bBotao
                    ProdutosDataGridView.Enabled = bBotao
            End Select
            F5Button.Enabled = ProdutosDataGridView.Enabled
            F6Button.Enabled = ProdutosDataGridView.Enabled

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Habilita", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the Check cells. With bF6, every row gets the opposite of row 0's current value, so
    ''' if row 0 is checked all rows become unchecked, whatever their own state. Without it, only
    ''' the current row is toggled and the cursor moves to the next row's check cell, wrapping to
    ''' row 0 after the last row. Does nothing unless the grid is enabled and has rows. Errors are
    ''' passed up with the method name for the F5/F6 handlers to show.
    ''' </summary>
    Private Sub Marcar(ByVal bF6 As Boolean)
        Dim bVal As Boolean = False
        Try
            If ProdutosDataGridView.Enabled = True AndAlso ProdutosDataGridView.RowCount > 0 Then
                If bF6 Then
                    With ProdutosDataGridView
                        If .RowCount > 0 Then
                            bVal = Not (.Rows(0).Cells(Colunas.Check).Value) 'CheckBox
                            For iCont As Integer = 0 To .Rows.Count - 1
                                .Rows(iCont).Cells(Colunas.Check).Value = bVal
                            Next
                        End If
                    End With
                Else
                    ' Uses CurrentRow, so a current row must exist.
                    bVal = Not (ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentRow.Index).Cells(Colunas.Check).Value)
                    ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentRow.Index).Cells(Colunas.Check).Value = bVal
                    If ProdutosDataGridView.CurrentRow.Index + 1 <= ProdutosDataGridView.RowCount - 1 Then
                        ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentRow.Index + 1).Cells("CHECK")
                        ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentRow.Index).Cells(Colunas.Check).Selected = True
                    Else
                        ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(0).Cells(Colunas.Check)
                        ProdutosDataGridView.Rows(0).Cells(Colunas.Check).Selected = True
                    End If
                End If
                ProdutosDataGridView.Select()
            End If
        Catch ex As Exception
            Throw New Exception("Marcar - " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the value in ValorTextBox to every row for the field picked by the Compra, Margem or
    ''' Venda radio, then recomputes the related field, the % column and Check. In index mode the
    ''' typed number is a percentage applied to the database value. In value mode the typed number
    ''' becomes the new field value. The package size divides the sale price and multiplies the
    ''' cost, so a sale price is per unit and a cost is per package. Errors show the code and
    ''' description of the row being processed.
    ''' </summary>
    Private Sub Mudanca()
        Dim sField As New String("")
        Dim sField2 As New String("")
        Dim sTipo As New String("")
        Dim sMensagem As New String("")
        Dim dValor As Decimal
        Dim dFator As Decimal

        Try
            If ProdutosDataGridView.RowCount > 0 Then
                ' The field is chosen only in value or index mode. sField names the grid column to
                ' write, sField2 the database column used as the base in index mode, and sTipo the
                ' letter that decides the recalculation below.
                If ValorRadioButton.Checked OrElse IndiceRadioButton.Checked Then
                    If CompraRadioButton.Checked Then
                        sField = "COMPRA"
                        sField2 = "VLRCOMPRA"
                        sTipo = "C"
                    ElseIf MargemRadioButton.Checked Then
                        sField = "MARGEM"
                        sField2 = "PERMARGEM"
                        sTipo = "M"
                    ElseIf VendaRadioButton.Checked Then
                        sField = "VENDA"
                        sField2 = "VLRVENDA"
                        sTipo = "V"
                    End If
                End If
                For iCont As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                    sMensagem = String.Empty
                    ' Kept up to date so that an error message names the row that failed.
                    sMensagem = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Codigo).Value & " - " & ProdutosDataGridView.Rows(iCont).Cells(Colunas.Descricao).Value
                    If IndiceRadioButton.Checked Then
                        ' Index mode raises or lowers the database value by the typed percent.
                        ' Example: VLRVENDA 20.00 and 10 give 20.00 + 20.00*10/100 = 22.00. Using
                        ' the database value, not the grid value, means running the change twice
                        ' does not compound.
                        dValor = CDec(ProdutosDataGridView.Rows(iCont).Cells(sField2).Value)
                        dValor += (dValor * Convert.ToDecimal(ValorTextBox.Text) / 100)
                        ' Tagging Indice makes the % cell of this row editable in
                        ' ProdutosDataGridView_KeyPress. The % value written here is replaced
                        ' further down by the sale-price change.
                        ProdutosDataGridView.Rows(iCont).Cells(Colunas.Indice).Value = sTipo
                        ProdutosDataGridView.Rows(iCont).Cells(Colunas.Altera).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(ValorTextBox.Text, 2, True))
                    Else
                        dValor = Convert.ToDecimal(ValorTextBox.Text)
                    End If
                    ' Margins are kept with 4 decimals, money values with iCasasVlr.
                    If sTipo = "M" Then
                        ProdutosDataGridView.Rows(iCont).Cells(sField).Value = publicas.objAUX.FormatDec(dValor, 4, True)
                    Else
                        ProdutosDataGridView.Rows(iCont).Cells(sField).Value = publicas.objAUX.FormatDec(dValor, iCasasVlr, True)
                    End If

                    ' Package size is the factor when above zero; otherwise 1, so divisions by
                    ' dFator never divide by zero.
                    If ProdutosDataGridView.Rows(iCont).Cells(Colunas.Embalagem).Value > 0 Then
                        dFator = CDec(ProdutosDataGridView.Rows(iCont).Cells(Colunas.Embalagem).Value)
                    Else
                        dFator = 1
                    End If

                    With ProdutosDataGridView.Rows(iCont)
                        Select Case sTipo.ToUpper
                            Case "C"
                                ' After a cost change, a row whose margin is not fixed keeps its
                                ' sale price and gets a new margin. Example: Venda 15, Compra 10,
                                ' Embalagem 1 give 100*15/10*1 = 150, minus 100 = 50. With
                                ' Embalagem 6, Compra 60 and Venda 12, the result is 100*12/60*6 -
                                ' 100 = 20. With a zero cost, the margin becomes 0.
                                If .Cells(Colunas.Fixa).Value = "N" Then
                                    If .Cells(Colunas.Compra).Value > 0 Then
                                        dValor = CDec(((100 * .Cells(Colunas.Venda).Value) / .Cells(Colunas.Compra).Value) * dFator)
                                        dValor -= 100
                                    Else
                                        dValor = 0
                                    End If
                                    .Cells(Colunas.Margem).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, 4, True))
                                Else
                                    ' With a fixed margin, the sale price follows the cost
                                    ' instead. Compra 10 and Margem 50 give 10*50/100 + 10 = 15,
                                    ' divided by the package size.
                                    dValor = CDec((.Cells(Colunas.Compra).Value * .Cells(Colunas.Margem).Value) / 100)
                                    dValor += .Cells(Colunas.Compra).Value
                                    dValor = dValor / dFator
                                    .Cells(Colunas.Venda).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, iCasasVlr, True))
                                End If
                            Case "M"
                                ' A margin change always recomputes the sale price, whatever the
                                ' Fixa flag, with the same formula as the fixed-margin cost case.
                                .Cells(Colunas.Venda).Value = Convert.ToDecimal(publicas.objAUX.FormatDec((((((.Cells(Colunas.Margem).Value * .Cells(Colunas.Compra).Value) / 100) + .Cells(Colunas.Compra).Value) / dFator)), iCasasVlr, True))
                            Case "V"
                                ' After a sale-price change, a row whose margin is not fixed gets
                                ' a new margin, with the same formula as in the cost case.
                                If .Cells(Colunas.Fixa).Value = "N" Then
                                    If .Cells(Colunas.Compra).Value > 0 Then
                                        dValor = CDec(((100 * .Cells(Colunas.Venda).Value) / .Cells(Colunas.Compra).Value) * dFator)
                                        dValor -= 100
                                    Else
                                        dValor = 0
                                    End If
                                    .Cells(Colunas.Margem).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, 4, True))
                                Else
                                    ' With a fixed margin, the cost is worked back from the sale
                                    ' price. Venda 15 and Margem 50 give 100*15/150 = 10, times
                                    ' the package size.
                                    dValor = CDec(100 * .Cells(Colunas.Venda).Value / (.Cells(Colunas.Margem).Value + 100))
                                    dValor *= dFator
                                    .Cells(Colunas.Compra).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, iCasasVlr, True))
                                End If
                        End Select
                        ' % column is the change of the new sale price against the database price.
                        ' Venda 22 and VendaAnt 20 give 2200/20 - 100 = 10.00. With no previous
                        ' price it is 0.
                        If .Cells(Colunas.VendaAnt).Value > 0 Then
                            .Cells(Colunas.Altera).Value = publicas.objAUX.FormatDec((((100 * .Cells(Colunas.Venda).Value) / .Cells(Colunas.VendaAnt).Value) - 100), 2, True)
                        Else
                            .Cells(Colunas.Altera).Value = "0,00"
                        End If
                        ' A row is marked for saving only when its sale price actually moved, so a
                        ' cost-only change that keeps the sale price stays unchecked.
                        .Cells(Colunas.Check).Value = (.Cells(Colunas.Altera).Value <> 0)
                    End With
                Next

            End If
        Catch ex As Exception
            ' Puts the error text before the row identification built above.
            If sMensagem <> String.Empty Then
                sMensagem = ex.Message & vbCrLf & sMensagem
            Else
                sMensagem = ex.Message
            End If
            MessageBox.Show(Me, sMensagem, "Erro Mudanca", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the text of ProdutoTextBox for the current store. If that read reports failure and
    ''' the text is numeric, it tries again with the last argument of Produto_Preco set to True. A
    ''' single match is used directly; several matches open the picker. The chosen product is added
    ''' to the grid unless it is already there, and then F3 is simulated to toggle the grid and
    ''' search box. A first read that succeeds with zero rows is reported as not found without a
    ''' retry.
    ''' </summary>
    Private Function PesquisaProduto() As Boolean
        Dim blExiste As Boolean = False
        Try
            PesquisaProduto = False
            _oComando.CommandText = StringConexao.Produto_Preco(Nothing, drEmpresa.Item("COD_LOJA"), ProdutoTextBox.Text, False)   '12/02/2021
            _drProd = Nothing
            _dtProduto = New DataTable
            If _oAdo.GenericReadSql(_dtProduto, _oComando, "Produto", Nothing, True) Then
                If _dtProduto.Rows.Count > 0 Then
                    blExiste = True
                End If
            Else
                If objAUX.TestNumero(ProdutoTextBox.Text) Then
                    _oComando.CommandText = StringConexao.Produto_Preco(Nothing, drEmpresa.Item("COD_LOJA"), ProdutoTextBox.Text, True)
                    If _oAdo.GenericReadSql(_dtProduto, _oComando, "Produto", Nothing, True) Then
                        If _dtProduto.Rows.Count > 0 Then
                            blExiste = True
                        End If
                    End If
                End If
            End If
            If blExiste Then
                If _dtProduto.Rows.Count = 1 Then
                    _drProd = _dtProduto.Rows(0)
                Else
                    ' The user picks from the rows in the browser; a Nothing result is handled by
                    ' the check below.
                    _drProd = _oBrowser.BrowseTable(_dtProduto, "Produtos", "P", False, False, False, True, True, False, False)
                End If
            Else
                MessageBox.Show(Me, "Produto Não Encontrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            If Not _drProd Is Nothing Then

                If Not Existe("A", String.Empty) Then 'Loja + produto
                    AdicionaProd()
                    ' Runs the F3 toggle after adding, using the grid's enabled state that
                    ' AdicionaProd restored.
                    F3Button_Click(New Object, New EventArgs)
                Else
                    MessageBox.Show(Me, "Produto Já Informado, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PesquisaProduto = False
        End Try
    End Function

    Private Function PrecoVal(sEmpresa As String) As Boolean
        Dim oComando As New StringBuilder '03/02/2021
        Dim sTipo As New String("")
        Dim sField As New String("")
        Dim sHistorica As New String("")
        Dim sHora As New String("")

        Try
            PrecoVal = False
            _oComando.CommandText = ""

            sHora = _oData.DToS(publicas.drEmpresa.Item("DTA_FATURAMENTO"))
            ' Closes any popup still open before showing its own, so only one popup is shown at a
            ' time.
            FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Gravando Produtos"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            If IndividualRadioButton.Checked Then
                sTipo = "I"
            Else
                If IndiceRadioButton.Checked Then
                    sTipo = "D"
                Else
                    sTipo = "V"
                End If
            End If
            If CompraRadioButton.Checked Then
                sField = "C"
            Else
                If MargemRadioButton.Checked Then
                    sField = "M"
                Else
                    sField = "V"
                End If
            End If

            For iCont As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                _oMsg.lblMSG.Text = "Produtos " & iCont + 1 & " de " & ProdutosDataGridView.Rows.Count
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                With ProdutosDataGridView.Rows(iCont)
                    ' Same value checks as AtuValor, applied here to every row. A failure jumps to
                    ' Final, and Finally still closes the popup.
                    If .Cells(Colunas.Venda).Value <= 0 Then
                        MessageBox.Show(Me, "Valor de Venda Inválido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Venda)
                        .Cells(Colunas.Check).Value = False
                        GoTo Final
                    End If
                    If .Cells(Colunas.Margem).Value <= 0 Then
                        MessageBox.Show(Me, "Valor de Margem Inválido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Margem)
                        .Cells(Colunas.Check).Value = False
                        GoTo Final
                    End If
                    If .Cells(Colunas.Compra).Value <= 0 Then
                        MessageBox.Show(Me, "Valor de Compra Inválido .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iCont).Cells(Colunas.Compra)
                        .Cells(Colunas.Check).Value = False
                        GoTo Final
                    End If
                    'Atualização de produto_preco
                    oComando.AppendLine(ClassComando.ProdutoPreco(.Cells(Colunas.Codigo).Value, sEmpresa, _oData.CToS(ValidadeMaskedTextBox.Text), .Cells(Colunas.Descricao).Value,
                                                .Cells(Colunas.Embalagem).Value, .Cells(Colunas.Compra).Value, .Cells(Colunas.Margem).Value, .Cells(Colunas.Venda).Value, sTipo, sField, sUser)) '03/02/2021

                    sHistorica = String.Empty
                    sHistorica &= "COMPRA " & .Cells(Colunas.CompraAnt).Value & " POR " & .Cells(Colunas.Compra).Value & " "
                    sHistorica &= "MARGEM " & .Cells(Colunas.MargemAnt).Value & " POR " & .Cells(Colunas.Margem).Value & " "
                    sHistorica &= "VENDA " & .Cells(Colunas.VendaAnt).Value & " POR " & .Cells(Colunas.Venda).Value & " "
                    sHistorica &= "EMBALAGEM " & .Cells(Colunas.Embalagem).Value & " "
                    sHistorica &= "FIXA " & .Cells(Colunas.Fixa).Value & " "
                    ' Unlike the immediate update, the history text also records the date the
                    ' price takes effect.
                    sHistorica &= "DATA " & ValidadeMaskedTextBox.Text.Trim '09/03/2021
                    oComando.AppendLine(StringConexao.INSERT_OCORRENCIA(sHistorica, sHora, sEmpresa, "1", .Cells(Colunas.Codigo).Value, sUser))
                    ' Every 200th index sends the builder. The builder is cleared only on success,
                    ' so failed text is resent later rather than lost.
                    If iCont > 0 AndAlso iCont Mod 200 = 0 Then
                        _oMsg.lblMSG.Text = "Gravando Produtos " & iCont + 1
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()
                        _oComando.CommandText = oComando.ToString
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            oComando.Clear()
                            _oComando.CommandText = String.Empty
                        End If
                    End If
                End With
            Next
            ' Sends whatever the 200-row batches left behind.
            If oComando.ToString <> String.Empty Then
                _oMsg.lblMSG.Text = "Finalizando Gravação"
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
                _oComando.CommandText = oComando.ToString
                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then 'FINALIZANDO
                    oComando.Clear()
                    _oComando.CommandText = String.Empty
                End If
            End If

            ' An empty builder means every batch was sent successfully.
            PrecoVal = (oComando.Length = 0)
        Catch ex As Exception
            ' Passed up with the method name for F12Button_Click to show.
            Throw New Exception("Erro PrecoVal" & vbCrLf & ex.Message)
        Finally
            FechaShow(_oMsg)
        End Try
' Target of the validation jumps; the function keeps the value PrecoVal had at that point.
Final:
    End Function

    ''' <summary>
    ''' Closes at once when the grid is empty; otherwise asks for confirmation so that grid edits
    ''' are not dropped by accident.
    ''' </summary>
    Private Sub Sair()
        Try
            If ProdutosDataGridView.Rows.Count > 0 Then
                If MessageBox.Show(Me, "Confirma Saída ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                    Close()
                End If
            Else
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when value entry is finished (Enter or Tab on ValorTextBox or the date box). In bulk
    ''' modes it applies Mudanca to all rows, switches to product mode with the grid enabled and
    ''' puts the cursor on row 0's Compra cell. In individual mode it just enables the grid for
    ''' per-row editing. Both paths reset the F2 and F3 colours to not toggled. Errors are passed up
    ''' to the key handler that called it.
    ''' </summary>
    Private Sub VerificaDados()
        Try
            If Not IndividualRadioButton.Checked Then
                Mudanca()
                Habilita("C", False)
                If ProdutosDataGridView.Rows.Count > 0 Then
                    ProdutosDataGridView.Select()
                    ProdutosDataGridView.Focus()
                    ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(0).Cells(Colunas.Compra)
                    ProdutosDataGridView.CurrentCell.Selected = True
                Else
                    ProdutoTextBox.HideSelection = False
                    ProdutoTextBox.Select()
                    ProdutoTextBox.Focus()
                End If
            Else
                ' Same order as IndividualRadioButton_Click: browse mode on first, then the value
                ' inputs off while the grid stays enabled.
                Habilita("B", True)
                ProdutosDataGridView.Select()
                Habilita("C", False)
            End If
            F2Button.BackColor = Color.WhiteSmoke
            F3Button.BackColor = Color.WhiteSmoke
        Catch ex As Exception
            Throw New Exception("Erro VerificaDados" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the SQL held in _sSelecao and adds every returned row from every table in the DataSet,
    ''' skipping codes already in the grid. Rows come in unchecked, and Seq is the row's position
    ''' within its own table plus 1, so it starts again at 1 for each table. The grid is then sorted
    ''' by description, row 0 is selected and the info labels show its data. Empty _sSelecao, or a
    ''' failed read, leaves the grid as it is.
    ''' </summary>
    Private Sub VerificaSelecao()
        Dim oDs As New DataSet
        Dim sData As String = String.Empty
        Dim oData As New Auxiliares.Data
        Dim blEnable As Boolean
        Try
            _dtProduto = New DataTable
            _oComando.CommandText = _sSelecao
            blEnable = False
            ' Nothing to load when no selection SQL was supplied.
            If _oComando.CommandText <> String.Empty Then
                If _oAdo.GenericReadSql(oDs, _oComando, "Produto", Nothing, True) AndAlso oDs.Tables.Count > 0 Then
                    FechaShow(_oMsg)
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Verificando Produtos ..."
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' Rows are added with the grid enabled. Finally restores the disabled state
                    ' only if this method changed it.
                    If ProdutosDataGridView.Enabled = False Then
                        blEnable = True
                        ProdutosDataGridView.Enabled = True
                    End If

                    'Estoque
                    For iDs As Integer = 0 To oDs.Tables.Count - 1
                        For iLinha As Integer = 0 To oDs.Tables(iDs).Rows.Count - 1
                            With oDs.Tables(iDs).Rows(iLinha)
                                If Not Existe("B", .Item("COD_PRODUTO").ToString) Then

                                    ' The Data column gets the validity date formatted by DToC, or
                                    ' blank when it is missing. The hidden Validade column keeps
                                    ' the raw value.
                                    If Trim(.Item("DTA_VALIDADE").ToString) <> String.Empty Then
                                        sData = oData.DToC(.Item("DTA_VALIDADE"))
                                    Else
                                        sData = String.Empty
                                    End If
                                    ProdutosDataGridView.Rows.Add(.Item("COD_PRODUTO").ToString,
                                                                    .Item("DSC_PRODUTO").ToString,
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("QTA_ESTOQUE"), iCasasQtd, True)),
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("QTA_EMBALAGEM"), iCasasQtd, True)),
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("VALOR_COMPRA"), iCasasVlr, True)),
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("PER_MARGEM"), 4, True)),
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr, True)),
                                                                    sData,
                                                                    Convert.ToDecimal("0,00"), 'Altera
                                                                    .Item("DSC_FANTASIA").ToString,
                                                                    .Item("DSC_LINHA_PRODUTO").ToString,
                                                                    .Item("DSC_ATRIBUTO_1").ToString,
                                                                    .Item("DSC_ATRIBUTO_2").ToString,
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("VALOR_PMU"), iCasasVlr, True)),
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("VALOR_VENDA"), iCasasVlr, True)),
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("VALOR_COMPRA"), iCasasVlr, True)),
                                                                    .Item("DSC_ENDERECO_PRODUTO"),
                                                                    .Item("DTA_VALIDADE"),
                                                                    iLinha + 1,
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("PER_CONVERSOR"), 2, True)),
                                                                    False, 'Check
                                                                    Nothing,
                                                                     .Item("FLG_MARGEM"),
                                                                    .Item("DSC_TECNICO").ToString,
                                                                    .Item("DSC_GRUPO_PRODUTO").ToString,
                                                                    Convert.ToDecimal(publicas.objAUX.FormatDec(.Item("PER_MARGEM"), 4, True)),
                                                                    .Item("QTD_DURACAO"),
                                                                    .Item("QTA_INFO"),
                                                                    .Item("DSC_UNIDADE_MEDIDA").ToString.Trim,
                                                                    .Item("DSC_OBSERVACAO").ToString.Trim)
                                End If
                            End With
                        Next
                    Next
                    ' Sorting by description means the Seq column, not row position, keeps the
                    ' order in which rows came from the query.
                    ProdutosDataGridView.Sort(ProdutosDataGridView.Columns("DESCRICAO"), System.ComponentModel.ListSortDirection.Ascending)
                    ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(0).Cells("codigo")
                    ProdutosDataGridView.Rows(0).Selected = True
                    With ProdutosDataGridView.Rows(0)
                        ProdutoTextBox.Text = .Cells(Colunas.Descricao).Value
                        FabricanteLabel.Text = .Cells(Colunas.Fabricante).Value
                        Atributo1Label.Text = .Cells(Colunas.Atributo1).Value
                        Atributo2Label.Text = .Cells(Colunas.Atributo2).Value
                        LinhaLabel.Text = .Cells(Colunas.Linha).Value
                        ' At load the current and database prices are equal, so the Preço label
                        ' shows VendaAnt here. SelectionChanged shows the current Venda instead.
                        CompraLabel.Text = .Cells(Colunas.CompraAnt).Value
                        VendaLabel.Text = .Cells(Colunas.VendaAnt).Value
                        custoLabel.Text = .Cells(Colunas.Pmu).Value
                        PrecoLabel.Text = .Cells(Colunas.VendaAnt).Value
                        OrdemLabel.Text = .Cells(Colunas.Seq).Value
                    End With
                    ' Clears the highlight on the first selected cell so the grid opens without a
                    ' highlighted cell.
                    ProdutosDataGridView.SelectedCells(0).Selected = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaSelecao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and on error, so the popup always closes and the grid's enabled
            ' state is always restored.
            FechaShow(_oMsg)
            If blEnable Then
                ProdutosDataGridView.Enabled = False
            End If
        End Try
    End Sub

#End Region

#Region "Botoes"
    ''' <summary>
    ''' Toggles between editing in the grid and choosing the change type in the panels.
    ''' Habilita("C", grid.Enabled) flips the grid: an enabled grid becomes disabled with the panels
    ''' enabled, and the other way round. The button is disabled while this runs, so a second press
    ''' or F2 key during the call does nothing. Gainsboro shows that the panels are active, and
    ''' focus goes to whichever mode radio is checked.
    ''' </summary>
    Private Sub F2Button_Click(sender As Object, e As EventArgs) Handles F2Button.Click
        Try
            If F2Button.Enabled Then
                F2Button.Enabled = False
                F2Button.Select()
                If ProdutosDataGridView.RowCount > 0 Then
                    Habilita("C", ProdutosDataGridView.Enabled)
                    If ProdutosDataGridView.RowCount > 0 Then
                        ' Highlights the current cell only when the grid is now enabled.
                        ProdutosDataGridView.CurrentCell.Selected = ProdutosDataGridView.Enabled
                    End If
                    If ProdutosDataGridView.Enabled Then
                        F2Button.BackColor = Color.WhiteSmoke
                        ProdutosDataGridView.Select()
                    Else
                        F2Button.BackColor = Color.Gainsboro
                        TipoPanel.Select()
                        TipoPanel.Focus()
                        If IndividualRadioButton.Checked Then
                            IndividualRadioButton.Focus()
                            IndividualRadioButton.Select()
                        ElseIf IndiceRadioButton.Checked Then
                            IndiceRadioButton.Focus()
                            IndiceRadioButton.Select()
                        ElseIf ValorRadioButton.Checked Then
                            ValorRadioButton.Focus()
                            ValorRadioButton.Select()
                        End If
                    End If
                Else
                    ProdutoTextBox.Select()
                End If
                ' Re-enabled on success here and in the Catch on error, so the button never stays
                ' disabled.
                F2Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Error F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F2Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Toggles between the grid and the product search box through browse mode: the grid takes the
    ''' opposite of its current state and the search box the opposite of the grid. Gainsboro shows
    ''' that the search box is active. blReabilita lets Finally re-enable the button only when this
    ''' call was the one that disabled it.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Dim blReabilita As Boolean = False
        Try
            If F3Button.Enabled Then
                F3Button.Enabled = False
                blReabilita = True
                Habilita("B", Not ProdutosDataGridView.Enabled)
                If ProdutosDataGridView.RowCount > 0 Then
                    ProdutosDataGridView.CurrentCell.Selected = ProdutosDataGridView.Enabled
                End If
                If ProdutosDataGridView.Enabled Then
                    F3Button.BackColor = Color.WhiteSmoke
                    ProdutosDataGridView.Select()
                Else
                    F3Button.BackColor = Color.Gainsboro
                    ProdutoTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If blReabilita Then
                F3Button.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' F5 toggles the check of the current row and moves to the next row.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            If F5Button.Enabled Then
                F5Button.Select()
                F5Button.Enabled = False
                Marcar(False)
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' F6 sets every row's check to the opposite of row 0's check.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                Marcar(True)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the label-printing form with one row for every checked grid row. Each row carries the
    ''' code, description, technical text, sale price rounded to iCasasVlr, store name, group, stock
    ''' and the extra unit and note fields, added in positional order. Nothing is shown when the
    ''' grid is empty. F12 also calls this after a successful save.
    ''' </summary>
    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim oFormEtiq As New Produto_Etiqueta.FormEtq001
        Try
            If F7Button.Enabled Then
                F7Button.Enabled = False
                If ProdutosDataGridView.RowCount > 0 Then
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde..."
                    _oMsg.Show()
                    _oMsg.Refresh()
                    'Etiqueta
                    oFormEtiq._bExterno = True
                    ' The label table is prepared by TableEtiqueta before any row is added to it.
                    TableEtiqueta(oFormEtiq._dtProdEtq)
                    For iCont As Integer = 0 To ProdutosDataGridView.RowCount - 1
                        _oMsg.lblMSG.Text = "Verificando Produto " & iCont + 1
                        If CBool(ProdutosDataGridView.Rows(iCont).Cells("CHECK").Value) Then
                            With ProdutosDataGridView.Rows(iCont)
                                oFormEtiq._dtProdEtq.Rows.Add(.Cells("CODIGO").Value, .Cells("DESCRICAO").Value,
                                         .Cells("TECNICO").Value,
                                         publicas.objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True),
                                         publicas.drEmpresa.Item("DSC_FANTASIA").ToString,
                                         .Cells("DSC_GRUPO_PRODUTO").Value, .Cells("ESTOQUE").Value,
                                         .Cells("QTD_DURACAO").Value, .Cells("QTA_INFO").Value, .Cells("DSC_UNIDADE_MEDIDA").Value, .Cells("DSC_OBSERVACAO").Value) '10/02/2021 '11/02/2021
                            End With
                        End If
                    Next
                    ' The popup is closed before the modal label form opens. Finally closes it
                    ' again in case an error came first.
                    FechaShow(_oMsg)
                    oFormEtiq.ShowDialog(Me)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Error F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
            F7Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' F9 leaves through Sair, which asks for confirmation when there are rows.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the grid after confirmation. The store list is reloaded, then the validity date
    ''' decides the path. A blank date (only slashes or spaces) or the billing date itself saves at
    ''' once through AtuValor. A later date schedules through PrecoVal. An earlier date saves
    ''' nothing. In multi-store mode the user confirms the store list and each store is saved in
    ''' turn, stopping at the first failure. On success the user may print labels and the form
    ''' closes.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim blSalvar As Boolean = False
        Dim sCodEmp As String = String.Empty
        Try
            If F12Button.Enabled Then
                F12Button.Select()
                F12Button.Enabled = False
                ' Mode A False disables the value inputs and search box while saving and leaves
                ' the grid enabled.
                Habilita("A", False)
                If ProdutosDataGridView.Rows.Count > 0 Then
                    blSalvar = (MessageBox.Show(Me, "Confirma Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes)
                    If blSalvar Then 'B-1410
                        ' Refreshes the shared store table in ProPublicas before any store is
                        ' written.
                        _oComando.CommandText = StringConexao.Loja(String.Empty)
                        ProPublicas.dtLoja = New DataTable
                        _oAdo.GenericReadSql(ProPublicas.dtLoja, _oComando, "Loja", Nothing, True)
                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Atualizando Produtos..."
                        _oMsg.Show(Me)
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()
                        _oComando.CommandText = String.Empty
                        ' Read as (date not blank AndAlso date = billing date) OrElse date blank.
                        ' Example: with billing date 10/05, a box showing "  /  /" or "10/05/…"
                        ' saves at once, a later date goes to the scheduled branch, and an earlier
                        ' date falls to the last Else.
                        If ValidadeMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty AndAlso _oData.CToD(ValidadeMaskedTextBox.Text) = drEmpresa.Item("DTA_FATURAMENTO") OrElse ValidadeMaskedTextBox.Text.Replace("/", "").Trim = String.Empty Then
                            If ProPublicas.bMultiloja Then
                                _frmInfo = New FormInfo
                                _frmInfo.arrDscLojas = _frmLoja.arrDscLojas
                                _frmInfo.sMsg = "As Seguintes Lojas serão Alteradas" & vbCrLf & "Confirma ?"
                                _frmInfo.ShowDialog()
                                If _frmInfo.bResult Then
                                    ' Stores already saved before a failing store stay saved; the
                                    ' loop only stops further stores.
                                    For i As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                                        sCodEmp = Trim(_frmLoja.arrCodLojas.Item(i))
                                        blSalvar = AtuValor(sCodEmp)
                                        If Not blSalvar Then Exit For
                                    Next
                                Else
                                    blSalvar = False
                                End If
                            Else
                                sCodEmp = Trim(publicas.drEmpresa.Item("COD_LOJA").ToString)
                                blSalvar = AtuValor(sCodEmp)
                            End If
                        ElseIf _oData.CToD(ValidadeMaskedTextBox.Text) > drEmpresa.Item("DTA_FATURAMENTO") Then
                            If ProPublicas.bMultiloja Then
                                _frmInfo = New FormInfo
                                _frmInfo.arrDscLojas = _frmLoja.arrDscLojas
                                _frmInfo.sMsg = "As Seguintes Lojas serão Alteradas" & vbCrLf & "Confirma ?"
                                _frmInfo.ShowDialog()
                                If _frmInfo.bResult Then
                                    For i As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                                        sCodEmp = Trim(_frmLoja.arrCodLojas.Item(i))
                                        blSalvar = PrecoVal(sCodEmp)
                                        If Not blSalvar Then Exit For
                                    Next
                                Else
                                    blSalvar = False
                                End If
                            Else
                                sCodEmp = Trim(publicas.drEmpresa.Item("COD_LOJA").ToString)
                                blSalvar = PrecoVal(sCodEmp)
                            End If
                        Else
                            ' A date before the billing date saves nothing, and the user gets the
                            ' "not altered" message.
                            blSalvar = False
                        End If
                        If Not blSalvar Then
                            MessageBox.Show(Me, "Os Dados não Foram Alterados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' Label printing defaults to No (Button2). The form closes after a
                            ' successful save whichever answer is given.
                            If MessageBox.Show(Me, "Dados Salvos com Sucesso !" & vbCrLf & "Confirma Geração de Etiquetas ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                F7Button_Click(New Object, New EventArgs)
                            End If
                            Close()
                        End If
                    End If
                End If
                ' Re-enabled on every normal exit and in the Catch; after a successful save the
                ' form has already been asked to close.
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub
#End Region

#Region "Key Press & Key Down & Cell Validated"

    ''' <summary>
    ''' Enter or Tab moves through the change-type radios and value inputs by control name.
    ''' Individual starts per-row editing. Index or Value moves on to the field radios. A field
    ''' radio runs its Click logic, which focuses ValorTextBox. ValorTextBox goes on to the date box
    ''' when it is enabled, or else applies the change. The date box applies the change.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles VendaRadioButton.KeyDown, MargemRadioButton.KeyDown, CompraRadioButton.KeyDown, IndiceRadioButton.KeyDown, IndividualRadioButton.KeyDown, ValorRadioButton.KeyDown, ValorTextBox.KeyDown, ValidadeMaskedTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Return OrElse e.KeyValue = Keys.Tab Then
                Select Case sender.name.ToString.ToUpper
                    Case "INDIVIDUALRADIOBUTTON"
                        IndividualRadioButton_CheckedChanged(sender, New EventArgs)
                    Case "INDICERADIOBUTTON", "VALORRADIOBUTTON"
                        CompraRadioButton.Select()
                    Case "COMPRARADIOBUTTON", "MARGEMRADIOBUTTON", "VENDARADIOBUTTON"
                        ' Passes a new EventArgs so the EventArgs.Empty guard in the radio
                        ' handlers lets the call through.
                        CompraRadioButton_CheckedChanged(sender, New EventArgs)
                    Case "VALORTEXTBOX"
                        ' Non-numeric text becomes 0 before it is used, so Mudanca's
                        ' Convert.ToDecimal does not fail on it.
                        If Not IsNumeric(ValorTextBox.Text) Then
                            ValorTextBox.Text = 0
                        End If
                        If ValidadeMaskedTextBox.Enabled Then
                            ValidadeMaskedTextBox.Select()
                        Else
                            VerificaDados()
                        End If
                    Case "VALIDADEMASKEDTEXTBOX"
                        Call VerificaDados()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre002_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the function keys to their buttons. Each button handler checks its own Enabled state,
    ''' so a key for a disabled button does nothing.
    ''' </summary>
    Private Sub FormPre002_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F2
                    F2Button_Click(sender, New EventArgs)
                Case Keys.F3
                    F3Button_Click(sender, New EventArgs)
                Case Keys.F5
                    F5Button_Click(sender, New EventArgs)
                Case Keys.F6
                    F6Button_Click(sender, New EventArgs)
                Case Keys.F7
                    F7Button_Click(sender, New EventArgs)
                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre002_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPre002_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Upper-cases every character this handler receives, including text typed into the
            ' search box.
            e.KeyChar = Char.ToUpper(e.KeyChar)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre002_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter, Right and Tab cycle the cursor Compra → Margem → Venda → Compra within the same row;
    ''' Left cycles the other way. Other columns are not moved, but the key is still marked handled,
    ''' so the grid's own Enter and arrow movement is suppressed for them. Setting CurrentCell
    ''' leaves the edited cell, which raises its validation and runs the recalculation in
    ''' CellValidated. _bSel is cleared only after the move, so the next keypress replaces the new
    ''' cell's text.
    ''' </summary>
    Private Sub ProdutosDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutosDataGridView.KeyDown
        Dim iRow As Integer = 0
        Dim iColunm As Integer = 0
        Try
            If ProdutosDataGridView.Rows.Count > 0 Then
                iRow = ProdutosDataGridView.CurrentCell.RowIndex
                iColunm = ProdutosDataGridView.CurrentCell.ColumnIndex
                If e.KeyValue = Keys.Enter OrElse e.KeyValue = Keys.Right OrElse e.KeyValue = Keys.Tab Then
                    Select Case iColunm
                        Case Colunas.Compra
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iRow).Cells(Colunas.Margem)
                        Case Colunas.Margem
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iRow).Cells(Colunas.Venda)
                        Case Colunas.Venda
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iRow).Cells(Colunas.Compra)
                    End Select
                    _bSel = False
                    e.Handled = True
                ElseIf e.KeyValue = Keys.Left Then
                    Select Case iColunm
                        Case Colunas.Compra
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iRow).Cells(Colunas.Venda)
                        Case Colunas.Margem
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iRow).Cells(Colunas.Compra)
                        Case Colunas.Venda
                            ProdutosDataGridView.CurrentCell = ProdutosDataGridView.Rows(iRow).Cells(Colunas.Margem)
                    End Select
                    _bSel = False
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Edits price cells directly from keypresses, without the grid's edit control. The cell text
    ''' is copied to a temporary TextBox and the key is applied by FormatVal.Valor with 4 decimals
    ''' for Margem and iCasasVlr for the rest. The result is written back and _bSel is set so
    ''' CellValidated will recalculate the row. On the first key in a cell the text is selected, so
    ''' typing replaces it; later keys go in at the saved caret position.
    ''' </summary>
    Private Sub ProdutosDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ProdutosDataGridView.KeyPress
        Dim oTextBox As New TextBox
        Try
            ' Enter is left to ProdutosDataGridView_KeyDown for navigation.
            If ProdutosDataGridView.RowCount > 0 AndAlso e.KeyChar <> ChrW(Keys.Enter) Then
                Dim iColumn As Integer = -1
                Dim iRow As Integer = -1
                iColumn = ProdutosDataGridView.CurrentCell.ColumnIndex
                iRow = ProdutosDataGridView.CurrentRow.Index
                ' Only Compra, Margem and Venda can be typed into, plus the % column on rows that
                ' Mudanca tagged in index mode.
                If iColumn = Colunas.Compra OrElse iColumn = Colunas.Margem OrElse iColumn = Colunas.Venda OrElse (iColumn = Colunas.Altera AndAlso ProdutosDataGridView.Rows(iRow).Cells(Colunas.Indice).Value IsNot Nothing) Then
                    ' A fixed margin ("S", in any letter case) cannot be changed by typing.
                    If iColumn = Colunas.Margem AndAlso ProdutosDataGridView.Rows(iRow).Cells(Colunas.Fixa).Value.ToString.ToUpper = "S" Then
                        e.Handled = True
                        Exit Sub
                    End If
                    oTextBox.Text = ProdutosDataGridView.Rows(iRow).Cells(iColumn).Value
                    If Not _bSel Then
                        oTextBox.SelectAll()
                    Else
                        oTextBox.SelectionStart = _iPosicao
                    End If
                    If iColumn <> Colunas.Margem Then
                        FormatVal.Valor(e, oTextBox, False, iCasasVlr)
                    Else
                        FormatVal.Valor(e, oTextBox, False, 4)
                    End If
                    ' Saved because oTextBox is a new instance on every key.
                    _iPosicao = oTextBox.SelectionStart
                    ProdutosDataGridView.Rows(iRow).Cells(iColumn).Value = oTextBox.Text
                    _bSel = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter runs the product search on the typed text.
    ''' </summary>
    Private Sub ProdutoTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoTextBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    Call PesquisaProduto()
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' In the bulk modes every key is filtered by FormatVal.Valor. In individual mode any key just
    ''' starts per-row editing and is swallowed, so nothing is typed into the box.
    ''' </summary>
    Private Sub ValorTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ValorTextBox.KeyPress
        Try
            If Not IndividualRadioButton.Checked Then
                FormatVal.Valor(e, ValorTextBox, False, iCasasVlr)
            Else
                IndividualRadioButton_Click(sender, New EventArgs)
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates a row after its price cell was typed into; it does nothing unless _bSel shows a
    ''' pending edit. The edited text is finalized by FormatVal.Valor and stored as Decimal for
    ''' Decimal columns. If cost, margin or sale price now differ from the database values, the
    ''' dependent field is recomputed with the same formulas as Mudanca, and the % and Check columns
    ''' are refreshed. When all three match the database values, % and Check are left as they were.
    ''' </summary>
    Private Sub ProdutosDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles ProdutosDataGridView.CellValidated
        Dim iColuna As Integer
        Dim iLinha As Integer
        Dim oTextBox As New TextBox
        Dim dValor As Decimal = 0
        Dim dFator As Decimal = 1

        Try
            If _bSel Then
                iColuna = -1
                iLinha = -1
                ' _iPosicao is also reset, so editing in the next cell starts with the caret at 0.
                _bSel = False 'Para não entrar no cellinvalidate
                _iPosicao = 0
                iColuna = ProdutosDataGridView.CurrentCell.ColumnIndex
                iLinha = ProdutosDataGridView.CurrentRow.Index
                oTextBox.Text = ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value
                If iColuna <> Colunas.Margem Then
                    FormatVal.Valor(Nothing, oTextBox, True, iCasasVlr)
                Else
                    FormatVal.Valor(Nothing, oTextBox, True, 4)
                End If
                If ProdutosDataGridView.Columns(iColuna).ValueType Is GetType(Decimal) Then
                    ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value = Convert.ToDecimal(oTextBox.Text)
                Else
                    ProdutosDataGridView.Rows(iLinha).Cells(iColuna).Value = oTextBox.Text
                End If

                ' Here the package size is the factor only when above 1; any smaller value uses 1.
                ' Example: Compra 120, Margem 50, Embalagem 12 give (60 + 120)/12 = 15 per unit.
                If ProdutosDataGridView.Rows(iLinha).Cells(Colunas.Embalagem).Value > 1 Then
                    dFator = ProdutosDataGridView.Rows(iLinha).Cells(Colunas.Embalagem).Value
                End If

                With ProdutosDataGridView.Rows(iLinha)
                    If .Cells(Colunas.Margem).Value <> .Cells(Colunas.MargemAnt).Value OrElse .Cells(Colunas.Venda).Value <> .Cells(Colunas.VendaAnt).Value OrElse .Cells(Colunas.Compra).Value <> .Cells(Colunas.CompraAnt).Value Then
                        Select Case iColuna
                            Case Colunas.Compra
                                ' Margin not fixed: the margin is recomputed from the sale price
                                ' and cost. A cost of zero leaves dValor at its initial 0, so the
                                ' margin becomes 0.
                                If .Cells(Colunas.Fixa).Value = "N" Then
                                    If .Cells(Colunas.Compra).Value > 0 Then
                                        dValor = CDec(((100 * .Cells(Colunas.Venda).Value) / .Cells(Colunas.Compra).Value) * dFator)
                                        dValor -= 100
                                    End If
                                    .Cells(Colunas.Margem).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, 4, True))
                                Else
                                    dValor = CDec((.Cells(Colunas.Compra).Value * .Cells(Colunas.Margem).Value) / 100)
                                    dValor += .Cells(Colunas.Compra).Value
                                    dValor = dValor / dFator
                                    .Cells(Colunas.Venda).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, iCasasVlr, True))
                                End If
                            ' A typed margin always moves the sale price. Compra 10 and Margem 50
                            ' with factor 1 give 15.
                            Case Colunas.Margem
                                dValor = CDec((.Cells(Colunas.Compra).Value * .Cells(Colunas.Margem).Value) / 100)
                                dValor += .Cells(Colunas.Compra).Value
                                dValor = dValor / dFator
                                .Cells(Colunas.Venda).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, iCasasVlr, True)) ' 19/09/2020
                            Case Colunas.Venda
                                If .Cells(Colunas.Fixa).Value = "N" Then
                                    If .Cells(Colunas.Compra).Value > 0 Then
                                        dValor = CDec(((100 * .Cells(Colunas.Venda).Value) / .Cells(Colunas.Compra).Value) * dFator)
                                        dValor -= 100
                                    End If
                                    .Cells(Colunas.Margem).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, 4, True))
                                Else
                                    ' Fixed margin: the cost is worked back from the sale price.
                                    ' Venda 15 and Margem 50 give 10, times the factor.
                                    dValor = CDec(100 * .Cells(Colunas.Venda).Value / (.Cells(Colunas.Margem).Value + 100))
                                    dValor *= dFator
                                    .Cells(Colunas.Compra).Value = Convert.ToDecimal(publicas.objAUX.FormatDec(dValor, iCasasVlr, True))
                                End If
                        End Select
                        If .Cells(Colunas.VendaAnt).Value > 0 Then
                            .Cells(Colunas.Altera).Value = publicas.objAUX.FormatDec((((100 * .Cells(Colunas.Venda).Value) / .Cells(Colunas.VendaAnt).Value) - 100), 2, True)
                        Else
                            .Cells(Colunas.Altera).Value = "0,00"
                        End If
                        ' Marks the row for AtuValor only when its sale price differs from the
                        ' database price.
                        .Cells(Colunas.Check).Value = (.Cells(Colunas.Altera).Value <> 0)
                    End If
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current row's details in the info labels. The Compra and Venda labels show the
    ''' database values; the Preço label shows the current, possibly edited, sale price.
    ''' </summary>
    Private Sub ProdutosDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ProdutosDataGridView.SelectionChanged
        Dim iLinha As Integer = -1
        Try
            If ProdutosDataGridView.Rows.Count > 0 Then
                iLinha = ProdutosDataGridView.CurrentRow.Index
                With ProdutosDataGridView.Rows(iLinha)
                    ProdutoTextBox.Text = .Cells(Colunas.Descricao).Value
                    FabricanteLabel.Text = .Cells(Colunas.Fabricante).Value
                    Atributo1Label.Text = .Cells(Colunas.Atributo1).Value
                    Atributo2Label.Text = .Cells(Colunas.Atributo2).Value
                    LinhaLabel.Text = .Cells(Colunas.Linha).Value
                    CompraLabel.Text = .Cells(Colunas.CompraAnt).Value
                    VendaLabel.Text = .Cells(Colunas.VendaAnt).Value
                    custoLabel.Text = .Cells(Colunas.Pmu).Value
                    PrecoLabel.Text = .Cells(Colunas.Venda).Value
                    OrdemLabel.Text = .Cells(Colunas.Seq).Value
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A blank date (only slashes and spaces) is accepted and later means "save now" in F12. An
    ''' invalid date, or one before the billing date, shows a message and reselects the box. The
    ''' event is never cancelled, so focus can still leave; F12 then saves nothing for a past date.
    ''' </summary>
    Private Sub ValidadeMaskedTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ValidadeMaskedTextBox.Validating
        Try
            If ValidadeMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                If publicas.objAUX.TestData(ValidadeMaskedTextBox.Text) Then
                    ' The comparison is skipped when the store has no billing date.
                    If publicas.drEmpresa.Item("DTA_FATURAMENTO") IsNot DBNull.Value AndAlso _oData.CToD(ValidadeMaskedTextBox.Text) < publicas.drEmpresa.Item("dta_faturamento") Then '18/09/2020
                        MessageBox.Show(Me, "Data de Validade Menor que Data Atual!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ValidadeMaskedTextBox.Select()
                        ValidadeMaskedTextBox.SelectAll()
                    End If
                Else
                    MessageBox.Show(Me, "Data Inválida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ValidadeMaskedTextBox.Select()
                    ValidadeMaskedTextBox.SelectAll()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidadeMaskedTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Finalizes the typed value with iCasasVlr decimals when the box loses focus, so Mudanca reads
    ''' a formatted number.
    ''' </summary>
    Private Sub ValorTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ValorTextBox.Validating
        Try
            FormatVal.Valor(Nothing, ValorTextBox, True, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


#End Region

End Class
