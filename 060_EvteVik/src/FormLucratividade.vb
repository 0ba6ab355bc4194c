' Shows a profitability grid for one store over a chosen date range and product selection. Load
' runs the connection check, the date dialog and the selection dialog, which fill _frmData and
' _oSelecionado. Shown then reads the tax-column setting, builds the grid columns with Desenhar
' and fills them with Carregar. Carregar queries two tables into _dsDados: Table 0 has one row per
' product and Table 1 has the individual sale lines. The commission for each product is summed
' from its sale lines, and net profit and margin are worked out before the row goes into the grid.
' The function-key buttons then read the grid's check column to toggle rows, total them, open the
' detail form or build report tables.
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Public Class FormLucratividade
    ''' <summary>
    ''' Each value is a grid column index and must match the order in which Desenhar adds the
    ''' columns and Carregar passes values to Rows.Add. The handlers also use raw indexes (1, 2–8,
    ''' 10, 20–22) that rely on this same order, so a reorder must be applied in all three places.
    ''' </summary>
    Public Enum Colunas As Integer
        COD_PRODUTO = 0
        DSC_PRODUTO = 1
        VLR_VENDA = 2
        VLR_PMU = 3
        VLR_LUCRO_BRUTO = 4
        VLR_DESCONTO = 5
        VLR_IMPOSTO = 6
        VLR_COMISSAO = 7
        VLR_LUCRO_LIQUIDO = 8
        PER_LUCRO = 9
        Sel = 10
        DTA_ULT_COMPRA = 11
        DTA_ULT_VENDA = 12
        DSC_FORNECEDOR = 13
        CURVA_RANKQ = 14
        CURVA_RANKV = 15
        CURVA_ABCQ = 16
        CURVA_ABCV = 17
        VLR_VENDA2 = 18
        QTD_EMBALAGEM = 19
        DSC_GRUPO_PRODUTO = 20
        VLR_COMPRA = 21
        QTD_PEDIDO = 22
    End Enum
    ''' <summary>
    ''' Holds the query text set in Carregar, and Load hands its Connection to VerDadosInicial, so
    ''' the same connection serves the connection check and the read.
    ''' </summary>
    Private _oCommand As New GenericCommand
    Private _oAdo As New GenericSql
    Private _oData As New Auxiliares.Data
    Private _frmSel As New Sel001.FrmSel001
    ''' <summary>
    ''' Progress popup for long loops. It is replaced with a new instance before each use and closed
    ''' through FechaShow, often more than once in a single path.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Stays Nothing unless Load fills it from the selection form. Whatever it holds is passed
    ''' unchanged to the query builder in Carregar.
    ''' </summary>
    Private _oSelecionado As PadraoSelecao = Nothing
    ''' <summary>
    ''' Rebuilt by each Carregar call. Table 0 feeds the grid rows, and Table 1 holds the sale lines
    ''' that F2, Carregar and MostrarDados filter by COD_PRODUTO.
    ''' </summary>
    Private _dsDados As New DataSet
    ''' <summary>
    ''' The date-range dialog. Its sDtInicio and sDtFinal are read later by Shown for the query and
    ''' by F7 for the report header, so the instance set in Load must remain assigned.
    ''' </summary>
    Private _frmData As New FormDat002
    ''' <summary>
    ''' Set in Shown from configuration. It decides whether tax is subtracted from net profit,
    ''' whether the tax column is visible, and it is forwarded to the detail form.
    ''' </summary>
    Private _bImposto As Boolean

    ''' <summary>
    ''' Opens the detail form with every Table 1 sale line of the current grid product. While that
    ''' modal dialog is open this form is hidden.
    ''' </summary>
    Private Sub F2Button_Click(sender As Object, e As EventArgs) Handles F2Button.Click
        Dim iCol As Integer = 0
        Dim oForm As New FormDetalhe
        Dim oRows() As DataRow = Nothing

        Try
            ' Disabling the button while the handler runs means a repeated F2 press that arrives
            ' through KeyDown finds Enabled False and does nothing. The same guard pattern is used
            ' in every button handler.
            If F2Button.Enabled Then
                F2Button.Enabled = False
                If ProdutoDataGridView.RowCount > 0 Then
                    iCol = ProdutoDataGridView.CurrentRow.Index
                    ' The product code comes from the grid cell and is matched as a quoted string
                    ' against Table 1. When no sale line matches, the detail form is not opened.
                    oRows = _dsDados.Tables(1).Select("COD_PRODUTO = '" & ProdutoDataGridView.Rows(iCol).Cells("COD_PRODUTO").Value & "'")
                    If oRows.Count > 0 Then
                        oForm._drProd = oRows
                        oForm._bImposto = _bImposto
                        ' The form is hidden before ShowDialog and made visible after it returns.
                        ' The Catch also sets Visible True so an error cannot leave the form
                        ' hidden.
                        Me.Hide()
                        oForm.ShowDialog(Me)
                        Me.Visible = True
                    End If
                End If
                ProdutoDataGridView.Select()
                F2Button.Enabled = True
            End If
        Catch ex As Exception
            F2Button.Enabled = True
            Me.Visible = True
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds up the seven value columns (sale to net profit) over every checked row into a one-row
    ''' table and shows it in the totals form.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Dim oTab As New DataTable
        Dim sFiltro As New String(CType(String.Empty, Char()))
        Dim oTotais As New FormTotal

        Try
            If F4Button.Enabled Then
                F4Button.Enabled = False

                If ProdutoDataGridView.RowCount > 0 Then

                    FechaShow(_oMsg)

                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Verificando Totais !"
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    ' Each column is typed Decimal so that the += lines below add numbers instead
                    ' of joining strings or failing on Object values.
                    oTab.Columns.Add("VLR_VENDA")
                    oTab.Columns("VLR_VENDA").DataType = GetType(Decimal)
                    oTab.Columns.Add("VLR_PMU")
                    oTab.Columns("VLR_PMU").DataType = GetType(Decimal)
                    oTab.Columns.Add("VLR_LUCRO_BRUTO")
                    oTab.Columns("VLR_LUCRO_BRUTO").DataType = GetType(Decimal)
                    oTab.Columns.Add("VLR_DESCONTO")
                    oTab.Columns("VLR_DESCONTO").DataType = GetType(Decimal)
                    oTab.Columns.Add("VLR_IMPOSTO")
                    oTab.Columns("VLR_IMPOSTO").DataType = GetType(Decimal)
                    oTab.Columns.Add("VLR_COMISSAO")
                    oTab.Columns("VLR_COMISSAO").DataType = GetType(Decimal)
                    oTab.Columns.Add("VLR_LUCRO_LIQUIDO")
                    oTab.Columns("VLR_LUCRO_LIQUIDO").DataType = GetType(Decimal)

                    For iRow = 0 To ProdutoDataGridView.RowCount - 1

                        _oMsg.lblMSG.Text = "Verificando " & (iRow + 1)
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        ' Cell 10 is the Sel check column, so only checked rows count toward the
                        ' totals.
                        If CType(ProdutoDataGridView.Rows(iRow).Cells(10).Value, Boolean) Then
                            ' The first checked row creates the single totals row and each later
                            ' checked row adds into it. For example, checked rows with sales of
                            ' 100 and 50 give VLR_VENDA 150, and the other six columns are summed
                            ' the same way.
                            If oTab.Rows.Count = 0 Then
                                oTab.Rows.Add(ProdutoDataGridView.Rows(iRow).Cells(2).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(3).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(4).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(5).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(6).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(7).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(8).Value)
                            Else
                                oTab.Rows(0)("VLR_VENDA") += ProdutoDataGridView.Rows(iRow).Cells(2).Value
                                oTab.Rows(0)("VLR_PMU") += ProdutoDataGridView.Rows(iRow).Cells(3).Value
                                oTab.Rows(0)("VLR_LUCRO_BRUTO") += ProdutoDataGridView.Rows(iRow).Cells(4).Value
                                oTab.Rows(0)("VLR_DESCONTO") += ProdutoDataGridView.Rows(iRow).Cells(5).Value
                                oTab.Rows(0)("VLR_IMPOSTO") += ProdutoDataGridView.Rows(iRow).Cells(6).Value
                                oTab.Rows(0)("VLR_COMISSAO") += ProdutoDataGridView.Rows(iRow).Cells(7).Value
                                oTab.Rows(0)("VLR_LUCRO_LIQUIDO") += ProdutoDataGridView.Rows(iRow).Cells(8).Value
                            End If
                        End If

                    Next

                    ' An empty table means no row was checked, so an alert is shown instead of the
                    ' totals form.
                    If oTab.Rows.Count > 0 Then
                        FechaShow(_oMsg)
                        oTotais._drTotais = oTab.Rows(0)
                        oTotais.ShowDialog(Me)
                    Else
                        MessageBox.Show(Me, "Não Existe Item Selecionado !",
                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If

                ProdutoDataGridView.Select()
                F4Button.Enabled = True
            End If
        Catch ex As Exception
            F4Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' Closes the progress popup on every exit path, including after an error or when the
            ' grid was empty.
            Call FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Flips the check box of the current row. With an empty grid CurrentRow is Nothing, so the
    ''' Catch shows the error and re-enables the button.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            If F5Button.Enabled Then
                F5Button.Enabled = False
                ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(10).Value = Not ProdutoDataGridView.Rows(ProdutoDataGridView.CurrentRow.Index).Cells(10).Value
                ProdutoDataGridView.Select()
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F5Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sets every row's check box to the same value so that a mixed state becomes uniform.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try

            If F6Button.Enabled Then

                F6Button.Enabled = False

                If ProdutoDataGridView.RowCount > 0 Then
                    ' The new value is the opposite of row 0's state. If row 0 is checked, all
                    ' rows are cleared; otherwise all rows are checked, whatever the other rows
                    ' held.
                    Dim bSel As Boolean = Not ProdutoDataGridView.Rows(0).Cells(10).Value

                    FechaShow(_oMsg)

                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Marcando Linhas"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Show()
                    _oMsg.Refresh()

                    For iRow = 0 To ProdutoDataGridView.RowCount - 1
                        _oMsg.lblMSG.Text = "Linha " & iRow
                        _oMsg.lblMSG.Refresh()
                        ProdutoDataGridView.Rows(iRow).Cells(10).Value = bSel

                    Next
                End If

                ProdutoDataGridView.Select()
                F6Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        Finally

            Call FechaShow(_oMsg)

        End Try
    End Sub

    ''' <summary>
    ''' Asks which profitability report to build, copies the checked grid rows into a table shaped
    ''' for that report and opens the report form.
    ''' </summary>
    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim oSMessages As New Auxiliares.SMessages
        Dim opc As New DialogResult
        opc = Nothing
        Dim oReport As New FormReport
        Dim oTab As New DataTable

        Try
            If F7Button.Enabled Then
                F7Button.Enabled = False


                ' The result of the custom message box is matched against DialogResult values
                ' below. The labels are Normal, Grupo, Totais and Cancela, and each matched result
                ' picks a report number and a column layout.
                opc = oSMessages.SvMsgBox("Atenção", "Relatório de Lucratividade:",
                                     MessageBoxIcon.Information,
                                    "7;3;1;2;", "Normal;Grupo;Totais;Cancela",
                                    Me)
                ' The report header dates come from the date dialog without the time suffix that
                ' Shown adds for the query.
                oReport._sDtade = _frmData.sDtInicio
                oReport._sDtaAte = _frmData.sDtFinal
                Select Case opc
                    ' Report 6 keeps product description and product group per checked row,
                    ' followed by the value columns, purchase value and order quantity.
                    Case DialogResult.Abort 'DETALHE
                        oReport._iRel = 6
                        Call FechaShow(_oMsg)

                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Verificando Produtos !"
                        _oMsg.Show(Me)

                        oTab.Columns.Add("DSC_PRODUTO")
                        oTab.Columns.Add("DSC_GRUPO_PRODUTO")
                        oTab.Columns.Add("VLR_VENDA")
                        oTab.Columns("VLR_VENDA").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_PMU")
                        oTab.Columns("VLR_PMU").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_LUCRO_BRUTO")
                        oTab.Columns("VLR_LUCRO_BRUTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_DESCONTO")
                        oTab.Columns("VLR_DESCONTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_IMPOSTO")
                        oTab.Columns("VLR_IMPOSTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_COMISSAO")
                        oTab.Columns("VLR_COMISSAO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_LUCRO_LIQUIDO")
                        oTab.Columns("VLR_LUCRO_LIQUIDO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_COMPRA")
                        oTab.Columns("VLR_COMPRA").DataType = GetType(Decimal)
                        oTab.Columns.Add("QTD_PEDIDO")
                        oTab.Columns("QTD_PEDIDO").DataType = GetType(Decimal)

                        For iRow = 0 To ProdutoDataGridView.RowCount - 1
                            If CType(ProdutoDataGridView.Rows(iRow).Cells(10).Value, Boolean) Then
                                ' Values are given by grid index in the same order as the columns
                                ' added above: description (1), group (20), values 2–8, purchase
                                ' value (21) and order quantity (22).
                                oTab.Rows.Add(ProdutoDataGridView.Rows(iRow).Cells(1).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(20).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(2).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(3).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(4).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(5).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(6).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(7).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(8).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(21).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(22).Value)
                            End If
                        Next

                        Call FechaShow(_oMsg)
                        oReport._dtReport = oTab
                    ' Report 7 has the same layout as report 6 but without the product
                    ' description, so each row starts with the group from cell 20.
                    Case DialogResult.OK
                        oReport._iRel = 7
                        Call FechaShow(_oMsg)

                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Verificando Produtos !"
                        _oMsg.Show(Me)

                        oTab.Columns.Add("DSC_GRUPO_PRODUTO")
                        oTab.Columns.Add("VLR_VENDA")
                        oTab.Columns("VLR_VENDA").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_PMU")
                        oTab.Columns("VLR_PMU").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_LUCRO_BRUTO")
                        oTab.Columns("VLR_LUCRO_BRUTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_DESCONTO")
                        oTab.Columns("VLR_DESCONTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_IMPOSTO")
                        oTab.Columns("VLR_IMPOSTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_COMISSAO")
                        oTab.Columns("VLR_COMISSAO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_LUCRO_LIQUIDO")
                        oTab.Columns("VLR_LUCRO_LIQUIDO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_COMPRA")
                        oTab.Columns("VLR_COMPRA").DataType = GetType(Decimal)
                        oTab.Columns.Add("QTD_PEDIDO")
                        oTab.Columns("QTD_PEDIDO").DataType = GetType(Decimal)

                        For iRow = 0 To ProdutoDataGridView.RowCount - 1
                            If CType(ProdutoDataGridView.Rows(iRow).Cells(10).Value, Boolean) Then
                                oTab.Rows.Add(ProdutoDataGridView.Rows(iRow).Cells(20).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(2).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(3).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(4).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(5).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(6).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(7).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(8).Value,
                                               ProdutoDataGridView.Rows(iRow).Cells(21).Value,
                                               ProdutoDataGridView.Rows(iRow).Cells(22).Value)
                            End If
                        Next

                        Call FechaShow(_oMsg)
                        oReport._dtReport = oTab

                    ' Report 5 keeps the product description but not the group. Cell 1 is followed
                    ' by values 2–8, 21 and 22.
                    Case DialogResult.No
                        oReport._iRel = 5

                        Call FechaShow(_oMsg)

                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Verificando Produtos !"
                        _oMsg.Show(Me)


                        oTab.Columns.Add("DSC_PRODUTO")
                        oTab.Columns.Add("VLR_VENDA")
                        oTab.Columns("VLR_VENDA").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_PMU")
                        oTab.Columns("VLR_PMU").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_LUCRO_BRUTO")
                        oTab.Columns("VLR_LUCRO_BRUTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_DESCONTO")
                        oTab.Columns("VLR_DESCONTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_IMPOSTO")
                        oTab.Columns("VLR_IMPOSTO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_COMISSAO")
                        oTab.Columns("VLR_COMISSAO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_LUCRO_LIQUIDO")
                        oTab.Columns("VLR_LUCRO_LIQUIDO").DataType = GetType(Decimal)
                        oTab.Columns.Add("VLR_COMPRA")
                        oTab.Columns("VLR_COMPRA").DataType = GetType(Decimal)
                        oTab.Columns.Add("QTD_PEDIDO")
                        oTab.Columns("QTD_PEDIDO").DataType = GetType(Decimal)

                        For iRow = 0 To ProdutoDataGridView.RowCount - 1
                            If CType(ProdutoDataGridView.Rows(iRow).Cells(10).Value, Boolean) Then
                                oTab.Rows.Add(ProdutoDataGridView.Rows(iRow).Cells(1).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(2).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(3).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(4).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(5).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(6).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(7).Value,
                                              ProdutoDataGridView.Rows(iRow).Cells(8).Value,
                                               ProdutoDataGridView.Rows(iRow).Cells(21).Value,
                                               ProdutoDataGridView.Rows(iRow).Cells(22).Value)
                            End If
                        Next
                        Call FechaShow(_oMsg)
                        oReport._dtReport = oTab
                End Select

                ' Any result not matched above leaves oTab with no columns and no rows, so this
                ' branch shows the no-items message instead of opening the report.
                If oTab.Rows.Count > 0 Then
                    oReport.ShowDialog(Me)
                Else
                    MessageBox.Show(Me, "Não Há itens Selecionados Para Geração do Relatório !",
                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ProdutoDataGridView.Select()
                F7Button.Enabled = True
            End If
        Catch ex As Exception
            F7Button.Enabled = True
            Call FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation and closes the form only when the answer is Yes.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Call Sair()
                End If
                ProdutoDataGridView.Select()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the profitability query for the date range, computes commission, net profit and margin
    ''' per product, and appends one grid row per Table 0 row. Errors are wrapped with the method
    ''' name and rethrown to the caller.
    ''' </summary>
    Private Function Carregar(ByVal sDtInicio As String, ByVal sDtFinal As String) As Boolean
        Dim bRet As Boolean = False
        Dim d_Lucro_Bruto As Decimal
        Dim d_Per As Decimal
        Dim dda As New String(CType(String.Empty, Char()))
        Dim dVlr As New String(CType(String.Empty, Char()))
        Dim ddat As DataRow()
        Try
            Dim oRow As DataRow = Nothing

            bRet = False

            ' A new DataSet is used so that tables from an earlier load are not mixed into this
            ' one.
            _dsDados = New DataSet

            _oMsg = New FrmShowAlert

            _oMsg.lblMSG.Text = "Verificando Seleção..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Show()
            _oMsg.Refresh()

            ' The store code, the current selection (possibly Nothing) and both date strings all
            ' go into the generated command text.
            _oCommand.CommandText = LandeZaOn.Lucratividade(Almevik.ProPublicas.sCodLoja, _oSelecionado, sDtInicio, sDtFinal)

            ' The rest of the method reads both Table 0 and Table 1, while this check only
            ' confirms that at least one table came back.
            If _oAdo.GenericReadSql(_dsDados, _oCommand, "Lucro") AndAlso _dsDados.Tables.Count > 0 Then

                For iRow = 0 To _dsDados.Tables(0).Rows.Count - 1

                    oRow = _dsDados.Tables(0).Rows(iRow)

                    _oMsg.lblMSG.Text = "Produto " & iRow + 1 & " De " & _dsDados.Tables(0).Rows.Count
                    _oMsg.lblMSG.Refresh()
                    Dim dCom As Decimal = 0
                    ' These are the sale lines of the current product. Their commissions are
                    ' summed into dCom, which stays 0 when the product has no lines.
                    ddat = _dsDados.Tables(1).Select("COD_PRODUTO = '" & oRow("COD_PRODUTO") & "'")

                    If ddat IsNot Nothing AndAlso ddat.Count > 0 Then

                        For iVda = 0 To ddat.Count - 1
                            Dim odtabcom As DataRow = ddat(iVda)

                            ' Each sale line's values are cast to the types CalculaComissao
                            ' expects and its result is added to the product total. A DBNull in
                            ' any of these fields would make the cast fail and abort the whole
                            ' load.
                            dCom += CalculaComissao(CType(odtabcom("VLR_LIQUIDO"), Decimal), _
                                                    CType(odtabcom("QTD_PEDIDO"), Decimal), _
                                                    CType(odtabcom("VL_PERC_COMISSAO"), Decimal), _
                                                    CType(odtabcom("PER_DESC_3"), Decimal), _
                                                    CType(odtabcom("FLG_PRODUTO_QUANTIDADE"), String), _
                                                    CType(odtabcom("PER_RESPONSAVEL"), Decimal), _
                                                    CType(odtabcom("FLG_SOBRE_PROMOCAO"), String), _
                                                    CType(odtabcom("PER_ENDERECO"), Decimal), _
                                                    CType(odtabcom("PER_MARGEM"), Decimal), _
                                                    CType(odtabcom("PER_DESCONTO"), Decimal))
                        Next
                    End If
                    ' Net profit is sale minus cost, minus discount, minus commission, minus tax
                    ' only when _bImposto is set. For example, sale 100, cost 60, discount 5, tax
                    ' 10 and commission 3 give 22 with tax and 32 without.
                    If _bImposto Then
                        d_Lucro_Bruto = CType(((oRow("VLR_VENDA") - oRow("VLR_PMU")) - oRow("VLR_DESCONTO") - oRow("VLR_IMPOSTO")) - dCom, Decimal)

                    Else
                        d_Lucro_Bruto = CType(((oRow("VLR_VENDA") - oRow("VLR_PMU")) - oRow("VLR_DESCONTO")) - dCom, Decimal)

                    End If

                    ' The computed commission and net profit are written back into the Table 0
                    ' row, so the dataset holds the same figures that the grid shows.
                    oRow("VLR_COMISSAO") = dCom
                    oRow("VLR_LUCRO_LIQUIDO") = d_Lucro_Bruto

                    ' Both date strings are cleared for each product so that a null date does not
                    ' carry over the previous product's value.
                    dda = String.Empty
                    dVlr = String.Empty
                    If oRow("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                        dda = _oData.DToC(CType(oRow("DTA_ULTIMA_COMPRA"), Date))
                    End If

                    If oRow("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                        dVlr = _oData.DToC(CType(oRow("DTA_ULTIMA_VENDA"), Date))
                    End If

                    ' The margin is net profit × 100 divided by the sale value, using 1 as the
                    ' divisor when the sale is 0. Net profit 22 on sales of 100 gives 22.00. Net
                    ' profit 22 on sales of 0 gives 2200.
                    d_Per = CType(d_Lucro_Bruto * 100, Decimal)

                    d_Per = d_Per / IIf(oRow("VLR_VENDA") = 0, 1, oRow("VLR_VENDA"))

                    ' Values are passed in Colunas order. The check column (index 10) starts True,
                    ' so every loaded row counts as selected. Index 4 shows the query's own
                    ' VLR_LUCRO_BRUTO, while index 8 shows the computed net profit.
                    ProdutoDataGridView.Rows.Add(oRow("COD_PRODUTO").ToString,
                                                 oRow("DSC_PRODUTO").ToString,
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("VLR_VENDA"), iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("VLR_PMU"), iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("VLR_LUCRO_BRUTO"), iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("VLR_DESCONTO"), iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("VLR_IMPOSTO"), iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(dCom, iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(d_Lucro_Bruto, iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(d_Per, 2, True)),
                                                 True, dda, dVlr,
                                                 oRow("DSC_FORNECEDOR").ToString,
                                                 oRow("CURVA_RANKQ"), oRow("CURVA_RANKV"),
                                                 oRow("CURVA_ABCQ").ToString,
                                                 oRow("CURVA_ABCV").ToString,
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("VALOR_VENDA"), iCasasVlr, True)),
                                                 oRow("QTA_EMBALAGEM"),
                                                 oRow("DSC_GRUPO_PRODUTO").ToString(),
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("VLR_COMPRA"), iCasasVlr, True)),
                                                 Convert.ToDecimal(objAUX.FormatDec(oRow("QTD_PEDIDO"), iCasasVlr, True)))

                Next

                ' Selects the first row and fills the side labels for it straight away, without
                ' waiting for a selection change.
                ProdutoDataGridView.Rows(0).Selected = True
                Call MostrarDados()
                ProdutoDataGridView.Select()

            Else
                Call FechaShow(_oMsg)
                MessageBox.Show(Me, "Não Existe Dados Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Leaves the Try block early. The Finally still runs and closes the progress popup.
            Exit Try

        Catch ex As Exception
            Call FechaShow(_oMsg)
            ' The popup is closed before the error is wrapped with the method name and thrown to
            ' the caller, which in Shown displays it.
            Throw New Exception("Erro Carregar" & vbNewLine & ex.Message)
        Finally
            Call FechaShow(_oMsg)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Adds all grid columns in the order that Colunas encodes. Only the first ten columns plus the
    ''' check column are visible; the rest hold data for the side labels and reports.
    ''' </summary>
    Private Sub Desenhar()
        Dim oCheck As New DataGridViewCheckBoxColumn
        Dim oFont As New Font("Arial", 10, FontStyle.Bold)

        ' The check column uses plain Boolean true and false values, which lets the handlers cast
        ' cell 10 with CType(..., Boolean) and negate it.
        oCheck.FalseValue = False
        oCheck.TrueValue = True
        oCheck.Name = "Sel"
        oCheck.HeaderText = ""
        oCheck.Width = 30
        oCheck.DefaultCellStyle.Font = oFont

        Try
            With ProdutoDataGridView

                .Columns.Add("COD_PRODUTO", "Código")
                .Columns("COD_PRODUTO").Width = 80
                .Columns("COD_PRODUTO").Visible = False
                .Columns("COD_PRODUTO").DefaultCellStyle.Font = oFont

                .Columns.Add("DSC_PRODUTO", "Descrição")
                .Columns("DSC_PRODUTO").Width = 130
                .Columns("DSC_PRODUTO").DefaultCellStyle.Font = oFont


                .Columns.Add("VLR_VENDA", "Venda")
                .Columns("VLR_VENDA").ValueType = GetType(Decimal)
                .Columns("VLR_VENDA").Width = 80
                .Columns("VLR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_VENDA").DefaultCellStyle.Font = oFont

                .Columns.Add("VLR_PMU", "Custo")
                .Columns("VLR_PMU").ValueType = GetType(Decimal)
                .Columns("VLR_PMU").Width = 80
                .Columns("VLR_PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_PMU").DefaultCellStyle.Font = oFont

                .Columns.Add("VLR_LUCRO_BRUTO", "Bruto")
                .Columns("VLR_LUCRO_BRUTO").ValueType = GetType(Decimal)
                .Columns("VLR_LUCRO_BRUTO").Width = 80
                .Columns("VLR_LUCRO_BRUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_LUCRO_BRUTO").DefaultCellStyle.Font = oFont

                .Columns.Add("VLR_DESCONTO", "Desc.")
                .Columns("VLR_DESCONTO").ValueType = GetType(Decimal)
                .Columns("VLR_DESCONTO").Width = 80
                .Columns("VLR_DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_DESCONTO").DefaultCellStyle.Font = oFont

                .Columns.Add("VLR_IMPOSTO", "Imp.")
                .Columns("VLR_IMPOSTO").ValueType = GetType(Decimal)
                .Columns("VLR_IMPOSTO").Width = 60
                .Columns("VLR_IMPOSTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_IMPOSTO").DefaultCellStyle.Font = oFont
                ' Must run after Shown has set _bImposto, otherwise the tax column's visibility
                ' would use the field's default False.
                .Columns("VLR_IMPOSTO").Visible = _bImposto

                .Columns.Add("VLR_COMISSAO", "Comis.")
                .Columns("VLR_COMISSAO").ValueType = GetType(Decimal)
                .Columns("VLR_COMISSAO").Width = 60
                .Columns("VLR_COMISSAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_COMISSAO").DefaultCellStyle.Font = oFont


                .Columns.Add("VLR_LUCRO_LIQUIDO", "Liquido")
                .Columns("VLR_LUCRO_LIQUIDO").ValueType = GetType(Decimal)
                .Columns("VLR_LUCRO_LIQUIDO").Width = 80
                .Columns("VLR_LUCRO_LIQUIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_LUCRO_LIQUIDO").DefaultCellStyle.Font = oFont

                .Columns.Add("PER_LUCRO", "%")
                .Columns("PER_LUCRO").ValueType = GetType(Decimal)
                .Columns("PER_LUCRO").Width = 60
                .Columns("PER_LUCRO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PER_LUCRO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PER_LUCRO").DefaultCellStyle.Font = oFont


                ' Added at position 10 to match Colunas.Sel and the Cells(10) references in the
                ' handlers.
                .Columns.Add(oCheck)

                ' These hidden columns are read by MostrarDados through the Colunas indexes to
                ' fill the labels below the grid.
                .Columns.Add("DTA_ULT_COMPRA", "COMPRA")
                .Columns("DTA_ULT_COMPRA").Visible = False

                .Columns.Add("DTA_ULT_VENDA", "VENDA")
                .Columns("DTA_ULT_VENDA").Visible = False

                .Columns.Add("DSC_FORNECEDOR", "FORNECEDOR")
                .Columns("DSC_FORNECEDOR").Visible = False

                .Columns.Add("CURVA_RANKQ", "RANKQ")
                .Columns("CURVA_RANKQ").Visible = False

                .Columns.Add("CURVA_RANKV", "RANKV")
                .Columns("CURVA_RANKV").Visible = False

                .Columns.Add("CURVA_ABCQ", "ABCQ")
                .Columns("CURVA_ABCQ").Visible = False

                .Columns.Add("CURVA_ABCV", "ABCV")
                .Columns("CURVA_ABCV").Visible = False

                .Columns.Add("VLR_VENDA2", "VLRVENDA")
                .Columns("VLR_VENDA2").Visible = False

                .Columns.Add("QTD_EMBALAGEM", "Embalagem")
                .Columns("QTD_EMBALAGEM").Visible = False
                ' The Decimal value type lets MostrarDados format the packaging quantity with
                ' FormatDec.
                .Columns("QTD_EMBALAGEM").ValueType = GetType(Decimal)

                .Columns.Add("DSC_GRUPO_PRODUTO", "GRUPO")
                .Columns("DSC_GRUPO_PRODUTO").Visible = False

                .Columns.Add("VLR_COMPRA", "vlrCOMPRA")
                .Columns("VLR_COMPRA").Visible = False
                .Columns("VLR_COMPRA").ValueType = GetType(Decimal)

                .Columns.Add("QTD_PEDIDO", "PEDIDO")
                .Columns("QTD_PEDIDO").Visible = False
                .Columns("QTD_PEDIDO").ValueType = GetType(Decimal)

            End With

        Catch ex As Exception
            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the connection check and the date and selection dialogs before the form is shown,
    ''' building _oSelecionado for the query. Closing the date dialog with F9, cancelling the
    ''' selection, or a failed connection closes the form.
    ''' </summary>
    Private Sub FormLucratividade_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oServer As New Server

        Try
            ' When this check fails, a connection message is shown and the form closes.
            If VerDadosInicial(Me, oServer, _oCommand.Connection, False, False, sCodLoja, True, True, False, Auxiliares.Auxiliar.TipoConexao.Banco, False) Then
                ' The form is kept hidden while the modal date dialog is up and only becomes
                ' visible after the selection dialog returns.
                Me.Visible = False
                _frmData = New FormDat002
                _frmData.ShowDialog(Me)
                My.Application.DoEvents()
                ' _bF9 False means the date dialog was not abandoned. When it is True the form
                ' closes.
                If _frmData._bF9 = False Then
                    _frmSel = New Sel001.FrmSel001

                    ' The selection form is opened with type "R" set before ShowDialog.
                    _frmSel.sTipo = "R"
                    _frmSel.ShowDialog(Me)

                    Me.Visible = True

                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Verificando Seleção..."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Show()
                    _oMsg.Refresh()

                    ' A selection with no rows and bTodos not set still continues, leaving
                    ' _oSelecionado as Nothing for the query.
                    If _frmSel.Sair = False Then

                        If _frmSel.dtSel.Rows.Count > 0 OrElse _frmSel.bTodos Then

                            ' When bTodos is set, the selection object built by the selection form
                            ' is used as is.
                            If _frmSel.bTodos Then
                                _oSelecionado = _frmSel.oSelecionado

                            Else

                                ' A new PadraoSelecao is created for each row, so after the loop
                                ' _oSelecionado holds only the last row's criteria.
                                For iRow = 0 To _frmSel.dtSel.Rows.Count - 1

                                    _oSelecionado = New PadraoSelecao

                                    With _frmSel.dtSel

                                        _oSelecionado.dDias = .Rows(iRow)("NRO_DIA")
                                        _oSelecionado.sEstDe = .Rows(iRow)("ESTOQUE_DE")
                                        _oSelecionado.sEstAte = .Rows(iRow)("ESTOQUE_ATE")
                                        _oSelecionado.dPrecode = .Rows(iRow)("PRECO_DE")
                                        _oSelecionado.dPrecoate = .Rows(iRow)("PRECO_ATE")
                                        _oSelecionado.dEmb = .Rows(iRow)("QTA_EMBALAGEM")
                                        _oSelecionado.dMin = .Rows(iRow)("ESTOQUE_MINIMO")
                                        _oSelecionado.dValoripi = .Rows(iRow)("VALOR_IPI")
                                        _oSelecionado.cCurva = .Rows(iRow)("CURVA").ToString
                                        _oSelecionado.sDescricaode = .Rows(iRow)("DESCRICAO_DE").ToString
                                        _oSelecionado.sDescricaoate = .Rows(iRow)("DESCRICAO_ATE").ToString
                                        _oSelecionado.sSubstancia = .Rows(iRow)("COD_SUBSTANCIA").ToString
                                        _oSelecionado.sFabricante = .Rows(iRow)("COD_FABRICANTE").ToString
                                        _oSelecionado.sFornecedor = .Rows(iRow)("COD_FORNECEDOR").ToString
                                        _oSelecionado.sLinha = .Rows(iRow)("COD_LINHA").ToString
                                        _oSelecionado.sAtributo1 = .Rows(iRow)("COD_ATRIBUTO_1").ToString
                                        _oSelecionado.sAtributo2 = .Rows(iRow)("COD_ATRIBUTO_2").ToString
                                        _oSelecionado.sCurvaqtd = .Rows(iRow)("CURVA_ABCQ").ToString
                                        _oSelecionado.sCurvavalor = .Rows(iRow)("CURVA_ABCV").ToString
                                        _oSelecionado.sKit = .Rows(iRow)("FLAG_KIT").ToString
                                        _oSelecionado.sTipo = .Rows(iRow)("COD_TIPO_PRODUTO").ToString
                                        _oSelecionado.sEndereco = .Rows(iRow)("COD_ENDERECO_PRODUTO").ToString
                                        _oSelecionado.sGrupo = .Rows(iRow)("COD_GRUPO_PRODUTO").ToString
                                        _oSelecionado.sClassificacao = .Rows(iRow)("COD_CLASSIFICACAO").ToString
                                        _oSelecionado.sTributacao = .Rows(iRow)("COD_TRIBUTACAO").ToString
                                        _oSelecionado.sTributacaoporcentagen = .Rows(iRow)("PER_TRIBUTACAO").ToString
                                        _oSelecionado.sSituacao = .Rows(iRow)("COD_SITUACAO").ToString
                                        ' An empty status field defaults to "A".
                                        If .Rows(iRow)("FLAG_STATUS").ToString = String.Empty Then
                                            _oSelecionado.sStatus = "A"
                                        Else
                                            _oSelecionado.sStatus = .Rows(iRow)("FLAG_STATUS").ToString
                                        End If
                                        _oSelecionado.sVencimento = .Rows(iRow)("DTA_VENCIMENTO").ToString
                                        ' The ranking bounds are converted from their string
                                        ' forms, so an empty or non-numeric value throws here and
                                        ' the Catch shows it as a Load error.
                                        _oSelecionado.iRankingqtdde = CType(.Rows(iRow)("RANKING_QDE").ToString, Integer)
                                        _oSelecionado.iRankingqtdate = .Rows(iRow)("RANKING_QATE")
                                        _oSelecionado.dRankingvalorde = CType(.Rows(iRow)("RANKING_VDE").ToString, Decimal)
                                        _oSelecionado.dRankingvalorate = CType(.Rows(iRow)("RANKING_VATE").ToString, Decimal)
                                        _oSelecionado.sMenorque = .Rows(iRow)("MENOR_QUE").ToString
                                        _oSelecionado.sMaiorque = .Rows(iRow)("MAIOR_QUE").ToString
                                        _oSelecionado.sPrecode = .Rows(iRow)("DTA_PRECODE").ToString
                                        _oSelecionado.sPrecoate = .Rows(iRow)("DTA_PRECOATE").ToString
                                        ' Each row overwrites the shared store code, and Carregar
                                        ' later passes that code to the query.
                                        Almevik.ProPublicas.sCodLoja = .Rows(iRow)("COD_LOJA").ToString
                                        _oSelecionado.sVendade = .Rows(iRow)("VENDA_DE").ToString
                                        _oSelecionado.sVendaate = .Rows(iRow)("VENDA_ATE").ToString
                                        _oSelecionado.sCodPromo = .Rows(iRow)("COD_PROMOCAO").ToString
                                        _oSelecionado.sPbm = .Rows(iRow)("COD_PBM").ToString
                                        _oSelecionado.bVenda = (.Rows(iRow)("FLG_VENDAS").ToString = "S")
                                        _oSelecionado.bOrcamento = (.Rows(iRow)("FLG_ORCAMENTOS").ToString = "S")
                                    End With
                                Next
                            End If
                        End If
                    Else
                        Call Sair()
                    End If
                Else
                    ' Reached when the date dialog was closed with F9.
                    Call Sair()
                End If
            Else
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call Sair()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' Closes the "Verificando Seleção" popup opened above, whether or not loading went on.
            Call FechaShow(_oMsg)

        End Try


    End Sub

    ''' <summary>
    ''' Reads the tax setting, then builds and fills the grid. This work runs in Shown, after Load's
    ''' dialogs have supplied the date range and selection.
    ''' </summary>
    Private Sub FormLucratividade_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim sRet As New String(CType(String.Empty, Char()))
        Try
            sRet = "S"
            ' sRet is set to "S" before the call and whatever it holds afterwards decides the tax
            ' flag. The comparison ignores case, so "s" also turns tax on.
            Call Configuracao(Me, "Lucratividade", "Coluna Imposto", sRet, ConfiguracaoEnum.Empresa, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Banco, "R")
            _bImposto = (sRet.ToUpper = "S")

            ' Desenhar must run before Carregar because Rows.Add needs the columns. The _bImposto
            ' line above must run first because Desenhar reads it.
            Call Desenhar()
            ' " 23:59:59" is appended to the end date so that the range reaches the last second of
            ' that day.
            Call Carregar(_frmData.sDtInicio, _frmData.sDtFinal & " 23:59:59")

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLucratividade_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every side label, so a product missing a value does not show the previous product's
    ''' text.
    ''' </summary>
    Private Sub LimpaCampos()
        Try
            UltcCpaLabel.Text = String.Empty
            ForncedorLabel.Text = String.Empty
            UltVdaLabel.Text = String.Empty
            ValorLabel.Text = String.Empty
            RankQtdLabel.Text = String.Empty
            RankVlrLabel.Text = String.Empty
            AbcqLabel1.Text = String.Empty
            AbcvLabel1.Text = String.Empty
            VendaLabel.Text = String.Empty

            EmbalagemLabel.Text = String.Empty
        Catch ex As Exception
            Throw New Exception("Erro LimpaCampos" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the side labels from the current grid row's hidden columns and shows how many Table 1
    ''' sale lines that product has. It runs after loading and on every selection change.
    ''' </summary>
    Private Sub MostrarDados()
        Dim iLin As Integer = -1
        Try

            If ProdutoDataGridView.RowCount > 0 Then
                iLin = ProdutoDataGridView.CurrentRow.Index

                If iLin >= 0 Then
                    Call LimpaCampos()
                    Dim oRow As DataGridViewRow = ProdutoDataGridView.Rows(iLin)

                    ' A date label is set only when the cell is neither DBNull nor an empty
                    ' string. Carregar stores an empty string when the source date was null.
                    If oRow.Cells(Colunas.DTA_ULT_COMPRA).Value IsNot DBNull.Value AndAlso
                        oRow.Cells(Colunas.DTA_ULT_COMPRA).Value <> String.Empty Then
                        UltcCpaLabel.Text = oRow.Cells(Colunas.DTA_ULT_COMPRA).Value
                    End If
                    ForncedorLabel.Text = oRow.Cells(Colunas.DSC_FORNECEDOR).Value

                    If oRow.Cells(Colunas.DTA_ULT_VENDA).Value IsNot DBNull.Value AndAlso
                        oRow.Cells(Colunas.DTA_ULT_VENDA).Value <> String.Empty Then
                        UltVdaLabel.Text = oRow.Cells(Colunas.DTA_ULT_VENDA).Value
                    End If

                    ValorLabel.Text = oRow.Cells(Colunas.VLR_VENDA2).Value

                    RankQtdLabel.Text = oRow.Cells(Colunas.CURVA_RANKQ).Value
                    RankVlrLabel.Text = oRow.Cells(Colunas.CURVA_RANKV).Value

                    AbcqLabel1.Text = oRow.Cells(Colunas.CURVA_ABCQ).Value
                    AbcvLabel1.Text = oRow.Cells(Colunas.CURVA_ABCV).Value
                    EmbalagemLabel.Text = objAUX.FormatDec(oRow.Cells(Colunas.QTD_EMBALAGEM).Value, 4, True)
                    ' The sales label shows the count of matching sale lines, not a sum of
                    ' quantities, formatted with iCasasQtd decimal places.
                    Dim ddat() As DataRow = _dsDados.Tables(1).Select("COD_PRODUTO = '" & ProdutoDataGridView.Rows(iLin).Cells("COD_PRODUTO").Value & "'")

                    VendaLabel.Text = objAUX.FormatDec(ddat.Count, iCasasQtd, True)

                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro MostrarDados" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form. Any error is wrapped with the method name and rethrown to the caller's
    ''' Catch.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends F2, F4, F5, F6, F7 and F9 to the matching button handlers. Each handler's Enabled
    ''' check also blocks the key while that button is disabled.
    ''' </summary>
    Private Sub FormLucratividade_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try
            Select Case e.KeyValue
                Case Keys.F2
                    Call F2Button_Click(sender, New EventArgs)
                Case Keys.F4
                    Call F4Button_Click(sender, New EventArgs)
                Case Keys.F5
                    Call F5Button_Click(sender, New EventArgs)
                Case Keys.F6
                    Call F6Button_Click(sender, New EventArgs)
                Case Keys.F7
                    Call F7Button_Click(sender, New EventArgs)
                Case Keys.F9
                    Call F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormLucratividade_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the side labels in step with the selected row. Any error from MostrarDados is shown
    ''' here instead of being thrown further.
    ''' </summary>
    Private Sub ProdutoDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ProdutoDataGridView.SelectionChanged
        Try
            Call MostrarDados()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
