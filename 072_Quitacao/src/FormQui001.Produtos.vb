' Fills the product grid of the settlement form with the lines behind the row selected in
' vendaDataGridView, and keeps the grid layout and payment date in step with them. A title ("T")
' loads sale lines, then title lines, then, for clients of type "2", a second set of sale lines. A
' sale or return ("V"/"D") loads movement items from the database or from the cached _dtItens.
' Every grid row gets a TIPO tag ("VT" or "P"), and the SelectionChanged handler reads it to
' choose a layout. After filling, the first row is selected, the payment date is derived, and that
' handler is called directly.
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Data.SqlClient
Imports Almevik
Imports TorneRia
Imports TorneRia.Publicas
Imports TorneRia.SFuncoes
Imports Auxiliares.Publicas
Imports ClassNota.clsNotaFiscal
Imports TorneRia.SQLQuit

Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' cTipo picks the branch. With "V"/"D", an empty _dtItens and bNota True, the items come back
    ''' through dtnota and the grid stays empty, because it was already cleared. When _dtItens has
    ''' rows, bNota is not checked and the grid is filled from the cache. Any error is rethrown with
    ''' the method name added.
    ''' </summary>
    Private Sub PreencheProdutoDataGrid(ByVal cTipo As Char, Optional ByVal bNota As Boolean = False, Optional ByRef dtnota As DataTable = Nothing)


        ' These accumulators are shared by every loop below; each is reassigned before use on each
        ' row, so no value carries over from one row to the next.
        Dim DescontoTotalLinha As Decimal = 0
        Dim AcrescimoLinha As Decimal = 0
        Dim JurosLinha As Decimal = 0
        Dim TotalLinha As Decimal = 0
        Dim y As Integer
        Dim cWhere As String = New String("")
        Dim oCommand = New GenericCommand
        Dim dtM = New DataTable
        Dim dtT = New DataTable
        Dim oErro As Exception
        Dim rows() As DataRow
        Dim i = 0

        Try
            oCommand.Connection = GenericCommand.GenericConnection
            dtM = New DataTable
            dtT = New DataTable
            ' The alert is shown only when bDspMsgPrd is set; the Finally block checks the same
            ' flag before disposing it.
            If bDspMsgPrd Then
                oMsg = New Auxiliares.FrmShowAlert
                oMsg.lblMSG.Text = "Carregando informações de Venda/Título"
                oMsg.Show(Me)
                oMsg.Refresh()

            End If
            ' The grid is cleared here, which is what lets the first loop of each branch use the
            ' source row index (y or j) as the grid row index.
            produtoDataGridView.Rows.Clear()
            Select Case cTipo
                Case "T"
                    'Busca itens da venda/titulo ------------------------------------------------------------------------------------------------
                    cWhere = ComandoTxt.Venda_Produto("A", vendaDataGridView)
                    oCommand.CommandText = cWhere
                    oCommand.Parameters.Clear()

                    oCommand.Parameters.AddWithValue("@codcliente", publica.sCodCliente)
                    oCommand.Parameters.AddWithValue("@nrotitulo", vendaDataGridView.SelectedRows(0).Cells("coluna1").Value)
                    oCommand.Parameters.AddWithValue("@dtaGeracaoTitulo", oData.CToS(vendaDataGridView.SelectedRows(0).Cells("coluna4").Value))
                    oCommand.Parameters.AddWithValue("@flagFaturavel", "S")
                    oCommand.Parameters.AddWithValue("@CODLOJA", vendaDataGridView.SelectedRows(0).Cells("COD_LOJA").Value)
                    dtT.Clear()
                    ' Rows are added only when GenericReadSql returns True; otherwise this part
                    ' adds nothing and the method moves on to the title query.
                    If oADOSeven.GenericReadSql(dtT, oCommand, "Tit_Venda", oErro, True) Then
                        For y = 0 To dtT.Rows.Count - 1
                            produtoDataGridView.Rows.Add()
                            TotalLinha = GetValueDBNull(dtT.Rows(y).Item("VLR_VENDA"), 0)
                            DescontoTotalLinha = GetValueDBNull(dtT.Rows(y).Item("DESCONTO"), 0)
                            ' The grid shows the gross value before discount: VLR_VENDA 90 with
                            ' DESCONTO 10 gives 100 in coluna3 and 10 in coluna4.
                            TotalLinha = TotalLinha + DescontoTotalLinha

                            produtoDataGridView.Rows(y).Cells("coluna1").Value = dtT.Rows(y).Item("NRO_VENDA")
                            produtoDataGridView.Rows(y).Cells("coluna2").Value = Trim(dtT.Rows(y).Item("COD_CAIXA").ToString)
                            produtoDataGridView.Rows(y).Cells("coluna3").Value = objAUX.FormatDec(Str(TotalLinha), ProPublicas.iCasasVlr, True)
                            produtoDataGridView.Rows(y).Cells("coluna4").Value = objAUX.FormatDec(Str(DescontoTotalLinha), 2, True)
                            produtoDataGridView.Rows(y).Cells("coluna5").Value = objAUX.FormatDec(0, 2, True)
                            produtoDataGridView.Rows(y).Cells("coluna6").Value = objAUX.FormatDec(0, 2, True)
                            produtoDataGridView.Rows(y).Cells("coluna7").Value = Convert.ToDecimal(objAUX.FormatDec(dtT.Rows(y).Item("VLR_PAGAMENTO"), ProPublicas.iCasasVlr, True))
                            ' Only a strictly positive VLR_VENDA is marked "V"; zero or negative
                            ' values are marked "D".
                            produtoDataGridView.Rows(y).Cells("coluna8").Value = IIf(dtT.Rows(y).Item("VLR_VENDA") > 0, "V", "D") 'valor positivo Faturavel
                            produtoDataGridView.Rows(y).Cells("MARCARPRD").Value = True
                            produtoDataGridView.Rows(y).Cells("TIPO").Value = "VT"

                        Next
                    End If

                    'Busca itens do titulo ------------------------------------------------------------------------------------------------
                    cWhere = ComandoTxt.Titulo("B")
                    ' Parameters are cleared because the title query uses different parameter
                    ' names from the sale-line query that reused this command.
                    oCommand.Parameters.Clear()
                    oCommand.Connection = GenericCommand.GenericConnection

                    oCommand.CommandText = cWhere

                    With oCommand.Parameters
                        .AddWithValue("@CODRELACIONADO", publica.sCodCliente)
                        .AddWithValue("@nroTituloGerado", vendaDataGridView.SelectedRows(0).Cells("coluna1").Value)
                    End With
                    dtT.Clear()
                    If oADOSeven.GenericReadSql(dtT, oCommand, "TITULO", oErro, True) Then
                        ' i starts after the sale lines already in the grid, so title lines are
                        ' appended below them.
                        i = produtoDataGridView.Rows.Count
                        ' All rows for this result are added in one call, then filled by index i.
                        produtoDataGridView.Rows.Add(dtT.Rows.Count)
                        For j = 0 To dtT.Rows.Count - 1
                            TotalLinha = GetValueDBNull(dtT.Rows(j).Item("VLR_TITULO"), 0)
                            DescontoTotalLinha = GetValueDBNull(dtT.Rows(j).Item("VLR_DESCONTO"), 0)
                            AcrescimoLinha = GetValueDBNull(dtT.Rows(j).Item("VLR_ACRESCIMO"), 0)
                            JurosLinha = GetValueDBNull(dtT.Rows(j).Item("VLR_JUROS"), 0)
                            ' Net title value is VLR_TITULO + acréscimo + juros − desconto: 100 +
                            ' 5 + 2 − 10 gives 97 in coluna7, while coluna3 keeps the raw 100.
                            TotalLinha = TotalLinha + AcrescimoLinha + JurosLinha - DescontoTotalLinha

                            produtoDataGridView.Rows(i).Cells("coluna1").Value = dtT.Rows(j).Item("NRO_TITULO_FINANCEIRO")
                            ' Only titles in state "T" show a user in coluna2, taken from
                            ' DSC_OBSERVACAO through oFuncao.RetornaUser; all other states leave
                            ' it empty.
                            If dtT.Rows(j).Item("COD_ESTADO_TITULO").ToString = "T" Then
                                produtoDataGridView.Rows(i).Cells("coluna2").Value = oFuncao.RetornaUser(Trim(dtT.Rows(j).Item("DSC_OBSERVACAO").ToString))
                            Else
                                produtoDataGridView.Rows(i).Cells("coluna2").Value = String.Empty
                            End If
                            produtoDataGridView.Rows(i).Cells("coluna3").Value = dtT.Rows(j).Item("VLR_TITULO")
                            produtoDataGridView.Rows(i).Cells("coluna4").Value = objAUX.FormatDec(Str(DescontoTotalLinha), 2, True)
                            produtoDataGridView.Rows(i).Cells("coluna5").Value = objAUX.FormatDec(AcrescimoLinha, 2, True)
                            produtoDataGridView.Rows(i).Cells("coluna6").Value = objAUX.FormatDec(Str(JurosLinha), 2, True)
                            produtoDataGridView.Rows(i).Cells("coluna7").Value = objAUX.FormatDec(Str(TotalLinha), ProPublicas.iCasasVlr, True)
                            ' For title rows coluna8 holds the title state code, not the "V"/"D"
                            ' flag used for sale lines.
                            produtoDataGridView.Rows(i).Cells("coluna8").Value = dtT.Rows(j).Item("COD_ESTADO_TITULO")
                            produtoDataGridView.Rows(i).Cells("MARCARPRD").Value = True
                            produtoDataGridView.Rows(i).Cells("TIPO").Value = "VT"
                            i = i + 1
                        Next
                    End If

                    'Busca dados do juros - Cliente CDC               -------------------------------
                    If publica.oCliDataRow("COD_TIPO_CLIENTE") = "2" Then
                        'Verifica se existe juros  -------------------------------------
                        cWhere = ComandoTxt.Titulo("C")
                        ' This uses the same parameters and result table name as the first
                        ' sale-line query, but the command text comes from ComandoTxt.Titulo("C").
                        oCommand.CommandText = cWhere
                        oCommand.Parameters.Clear()


                        oCommand.Parameters.AddWithValue("@codcliente", publica.sCodCliente)
                        oCommand.Parameters.AddWithValue("@nrotitulo", vendaDataGridView.SelectedRows(0).Cells("coluna1").Value)
                        oCommand.Parameters.AddWithValue("@dtaGeracaoTitulo", oData.CToS(vendaDataGridView.SelectedRows(0).Cells("coluna4").Value))
                        oCommand.Parameters.AddWithValue("@flagFaturavel", "S")
                        oCommand.Parameters.AddWithValue("@CODLOJA", vendaDataGridView.SelectedRows(0).Cells("COD_LOJA").Value)
                        dtT.Clear()
                        If oADOSeven.GenericReadSql(dtT, oCommand, "Tit_Venda", oErro, True) Then
                            For y = 0 To dtT.Rows.Count - 1
                                ' Rows.Add() returns the index of the new row, so these lines are
                                ' appended after the title lines.
                                i = produtoDataGridView.Rows.Add()
                                TotalLinha = GetValueDBNull(dtT.Rows(y).Item("VLR_VENDA"), 0)
                                DescontoTotalLinha = GetValueDBNull(dtT.Rows(y).Item("DESCONTO"), 0)
                                TotalLinha = TotalLinha + DescontoTotalLinha

                                produtoDataGridView.Rows(i).Cells("coluna1").Value = dtT.Rows(y).Item("NRO_VENDA")
                                produtoDataGridView.Rows(i).Cells("coluna2").Value = Trim(dtT.Rows(y).Item("COD_CAIXA").ToString)
                                produtoDataGridView.Rows(i).Cells("coluna3").Value = objAUX.FormatDec(Str(TotalLinha), ProPublicas.iCasasVlr, True)
                                produtoDataGridView.Rows(i).Cells("coluna4").Value = objAUX.FormatDec(Str(DescontoTotalLinha), 2, True)
                                produtoDataGridView.Rows(i).Cells("coluna5").Value = objAUX.FormatDec(0, 2, True)
                                produtoDataGridView.Rows(i).Cells("coluna6").Value = objAUX.FormatDec(0, 2, True)
                                produtoDataGridView.Rows(i).Cells("coluna7").Value = Convert.ToDecimal(objAUX.FormatDec(dtT.Rows(y).Item("VLR_PAGAMENTO"), ProPublicas.iCasasVlr, True))
                                produtoDataGridView.Rows(i).Cells("coluna8").Value = IIf(dtT.Rows(y).Item("VLR_VENDA") > 0, "V", "D") 'valor positivo Faturavel
                                produtoDataGridView.Rows(i).Cells("MARCARPRD").Value = True
                                produtoDataGridView.Rows(i).Cells("TIPO").Value = "VT"

                            Next
                        End If

                    End If

                Case "V", "D"


                    ' An empty _dtItens means the items are read from the database; otherwise they
                    ' are filtered from the cached table.
                    If _dtItens.Rows.Count = 0 Then


                        cWhere = ComandoTxt.Venda_Produto("B", vendaDataGridView)
                        oCommand.CommandText = cWhere
                        oCommand.Parameters.Clear()

                        oCommand.Parameters.AddWithValue("@NROMOVIMENTACAO", vendaDataGridView.SelectedRows(0).Cells("coluna1").Value)
                        oCommand.Parameters.AddWithValue("@codCliente", vendaDataGridView.SelectedRows(0).Cells("COD_CLIENTE").Value)
                        oCommand.Parameters.AddWithValue("@codConsumidor", vendaDataGridView.SelectedRows(0).Cells("COD_CONSUMIDOR").Value)
                        oCommand.Parameters.AddWithValue("@codLoja", vendaDataGridView.SelectedRows(0).Cells("COD_LOJA").Value)
                        ' The movement date is formatted with oData.DToST, the same conversion the
                        ' cached filter below applies to DTA_MOV.
                        oCommand.Parameters.AddWithValue("@DTAMOVIMENTACAO", oData.DToST(vendaDataGridView.SelectedRows(0).Cells("coluna4").Value))

                        dtM.Clear()
                        ' With bNota False the grid is filled; with bNota True the DataTable is
                        ' handed back and the method returns early, skipping the date logic and
                        ' the selection handler but still running the Finally block.
                        If Not bNota Then
                            If oADOSeven.GenericReadSql(dtM, oCommand, "Itens", oErro, True) Then
                                produtoDataGridView.Rows.Add(dtM.Rows.Count)
                                For j = 0 To dtM.Rows.Count - 1
                                    ' The line discount sums the till discount and the three item
                                    ' discounts, each null read as 0: 1 + 2 + 0 + 0.5 gives 3.5 in
                                    ' coluna4.
                                    DescontoTotalLinha = GetValueDBNull(dtM.Rows(j).Item("VLR_DESC_CAIXA"), 0) + GetValueDBNull(dtM.Rows(j).Item("VLR_DESC_1"), 0) + GetValueDBNull(dtM.Rows(j).Item("VLR_DESC_2"), 0) + GetValueDBNull(dtM.Rows(j).Item("VLR_DESC_3"), 0)
                                    produtoDataGridView.Rows(j).Cells("coluna1").Value = dtM.Rows(j).Item("DSC_PRODUTO")
                                    ' A null QTD_PEDIDO falls back to "0" before formatting with
                                    ' iCasasQtd decimal places.
                                    produtoDataGridView.Rows(j).Cells("coluna2").Value = objAUX.FormatDec(Str(GetValueDBNull(dtM.Rows(j).Item("QTD_PEDIDO"), "0")), ProPublicas.iCasasQtd, True)
                                    produtoDataGridView.Rows(j).Cells("coluna3").Value = Convert.ToDecimal(objAUX.FormatDec(dtM.Rows(j).Item("VLR_ITEM"), ProPublicas.iCasasVlr, True))
                                    produtoDataGridView.Rows(j).Cells("coluna4").Value = objAUX.FormatDec(Str(DescontoTotalLinha), 2, True)
                                    produtoDataGridView.Rows(j).Cells("coluna5").Value = dtM.Rows(j).Item("STS_ITEM_MOVIMENTACAO")
                                    produtoDataGridView.Rows(j).Cells("MARCARPRD").Value = True
                                    produtoDataGridView.Rows(j).Cells("TIPO").Value = "P"
                                    produtoDataGridView.Rows(j).Cells("CODIGO").Value = dtM.Rows(j).Item("COD_PRODUTO").ToString
                                    produtoDataGridView.Rows(j).Cells("VENDA").Value = dtM.Rows(j).Item("NRO_MOVIMENTACAO").ToString
                                    produtoDataGridView.Rows(j).Cells("LOJA").Value = dtM.Rows(j).Item("COD_LOJA").ToString
                                    ' The individual discount columns keep the raw values,
                                    ' including DBNull, while coluna4 holds only their formatted
                                    ' sum.
                                    produtoDataGridView.Rows(j).Cells("DESC1").Value = dtM.Rows(j).Item("VLR_DESC_1")
                                    produtoDataGridView.Rows(j).Cells("DESC2").Value = dtM.Rows(j).Item("VLR_DESC_2")
                                    produtoDataGridView.Rows(j).Cells("DESC3").Value = dtM.Rows(j).Item("VLR_DESC_3")

                                    produtoDataGridView.Rows(j).Cells("DESCCAIXA").Value = dtM.Rows(j).Item("VLR_DESC_CAIXA")

                                    produtoDataGridView.Rows(j).Cells("VENDEDOR").Value = dtM.Rows(j).Item("COD_VENDEDOR").ToString
                                    ' DTAVENDA is filled only for product rows, and the
                                    ' payment-date logic below reads it from the first row.
                                    produtoDataGridView.Rows(j).Cells("DTAVENDA").Value = dtM.Rows(j).Item("DTA_MOVIMENTACAO")
                                Next
                                Exit Select
                            End If
                        Else
                            If oADOSeven.GenericReadSql(dtM, oCommand, "Itens", oErro, True) Then
                                dtnota = dtM
                                Return
                            End If
                        End If
                    Else
                        ' The cached items are filtered by the selected sale number, date and
                        ' store, then ordered by IDE_SEQFIS so the grid keeps fiscal sequence
                        ' order.
                        rows = _dtItens.Select("NRO_MOVIMENTACAO = '" & vendaDataGridView.SelectedRows(0).Cells("coluna1").Value & "' AND " & _
                                         " DTA_MOV = '" & oData.DToST(vendaDataGridView.SelectedRows(0).Cells("coluna4").Value) & "' AND " & _
                                         " COD_LOJA = '" & vendaDataGridView.SelectedRows(0).Cells("COD_LOJA").Value & "'", "IDE_SEQFIS")

                        ' If no cached row matches, the grid stays empty and the selection handler
                        ' later draws the empty layout.
                        If rows.Count > 0 Then
                            For j = 0 To rows.Count - 1
                                produtoDataGridView.Rows.Add()
                                With rows(j)
                                    DescontoTotalLinha = GetValueDBNull(.Item("VLR_DESC_CAIXA"), 0) + GetValueDBNull(.Item("VLR_DESC_1"), 0) + GetValueDBNull(.Item("VLR_DESC_2"), 0) + GetValueDBNull(.Item("VLR_DESC_3"), 0)
                                    produtoDataGridView.Rows(j).Cells("coluna1").Value = .Item("DSC_PRODUTO")
                                    produtoDataGridView.Rows(j).Cells("coluna2").Value = objAUX.FormatDec(Str(GetValueDBNull(.Item("QTD_PEDIDO"), "0")), ProPublicas.iCasasQtd, True)
                                    produtoDataGridView.Rows(j).Cells("coluna3").Value = Convert.ToDecimal(objAUX.FormatDec(.Item("VLR_ITEM"), ProPublicas.iCasasVlr, True))
                                    produtoDataGridView.Rows(j).Cells("coluna4").Value = objAUX.FormatDec(Str(DescontoTotalLinha), 2, True)
                                    produtoDataGridView.Rows(j).Cells("coluna5").Value = .Item("STS_ITEM_MOVIMENTACAO")
                                    produtoDataGridView.Rows(j).Cells("MARCARPRD").Value = True
                                    produtoDataGridView.Rows(j).Cells("TIPO").Value = "P"
                                    produtoDataGridView.Rows(j).Cells("CODIGO").Value = .Item("COD_PRODUTO").ToString
                                    produtoDataGridView.Rows(j).Cells("VENDA").Value = .Item("NRO_MOVIMENTACAO").ToString
                                    produtoDataGridView.Rows(j).Cells("LOJA").Value = .Item("COD_LOJA").ToString
                                    produtoDataGridView.Rows(j).Cells("DESC1").Value = .Item("VLR_DESC_1")
                                    produtoDataGridView.Rows(j).Cells("DESC2").Value = .Item("VLR_DESC_2")
                                    produtoDataGridView.Rows(j).Cells("DESC3").Value = .Item("VLR_DESC_3")

                                    produtoDataGridView.Rows(j).Cells("DESCCAIXA").Value = .Item("VLR_DESC_CAIXA")

                                    produtoDataGridView.Rows(j).Cells("VENDEDOR").Value = .Item("COD_VENDEDOR").ToString
                                    produtoDataGridView.Rows(j).Cells("DTAVENDA").Value = .Item("DTA_MOVIMENTACAO")
                                End With

                            Next
                        End If
                    End If
            End Select

            ' The payment date needs at least one grid row. With dtaVencimento set, the date is
            ' that value plus diasCarencias. With only diasCarencias non-zero, it is the first
            ' row's DTAVENDA plus that many days, e.g. sale date plus 30. With neither set, the
            ' box is cleared.
            If produtoDataGridView.Rows.Count > 0 Then
                produtoDataGridView.Rows(0).Selected = True
                If (Not String.IsNullOrEmpty(dtaVencimento)) OrElse (Not diasCarencias = 0) Then
                    If String.IsNullOrEmpty(dtaVencimento) Then
                        dtaPgtTextBox.Text = AcrescentarDiasAData(CDate(produtoDataGridView.Rows(0).Cells("DTAVENDA").Value), diasCarencias)
                    Else
                        dtaPgtTextBox.Text = AcrescentarDiasAData(CDate(dtaVencimento), diasCarencias)
                    End If
                Else
                    dtaPgtTextBox.Text = String.Empty
                End If
            End If

            ' The handler is called directly so the column layout matches the new rows even when
            ' selecting row 0 raised no SelectionChanged event.
            produtoDataGridView_SelectionChanged(produtoDataGridView, New System.EventArgs())
        Catch ex As Exception
            ' The caller receives a new exception carrying only this method's name and the inner
            ' message.
            Throw New Exception("Erro PreencheProdutoDataGrid - " & vbCrLf & ex.Message)

        Finally
            If bDspMsgPrd Then
                ' The alert is disposed on every exit path, including the early Return of the
                ' bNota branch.
                oMsg.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the increase and discount percentages typed by the user into oValores. Text that
    ''' objAUX.TestNumero rejects becomes 0, and any exception is swallowed, so oValores keeps
    ''' whatever had already been assigned.
    ''' </summary>
    Private Sub PreencheValoresTextBox()

        Try

            oValores.dAcrescPc = If(objAUX.TestNumero(AcrescimoTextBox.Text), Convert.ToDecimal(AcrescimoTextBox.Text), 0)
            oValores.dDescPc = If(objAUX.TestNumero(DescontoTextBox.Text), Convert.ToDecimal(DescontoTextBox.Text), 0)


        Catch ex As Exception

        End Try
    End Sub

    Private Sub produtoDataGridView_LostFocus(sender As Object, e As EventArgs) Handles produtoDataGridView.LostFocus


        ' Records the grid as the last focused control when it loses focus.
        oFocused = sender


    End Sub

    ''' <summary>
    ''' Redraws the column layout to match the TIPO tag of the selected row: "VT" for titles and
    ''' sale lines, "P" for products, anything else empty. A row with an empty TIPO leaves the
    ''' current layout in place.
    ''' </summary>
    Private Sub produtoDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles produtoDataGridView.SelectionChanged

        Dim cTipo As String = New String("")

        Try

            If produtoDataGridView.SelectedRows.Count > 0 Then
                ' TIPO is set on every row that PreencheProdutoDataGrid writes, so an empty value
                ' only occurs on rows filled elsewhere.
                cTipo = produtoDataGridView.SelectedRows(0).Cells("TIPO").Value
                If Not String.IsNullOrEmpty(cTipo) Then
                    Select Case cTipo
                        Case "VT"
                            DesenharTituloVendaGrid(produtoDataGridView)
                        Case "P"
                            DesenharProdutoGrid(produtoDataGridView)
                        Case Else
                            DesenharGridVazio(produtoDataGridView)
                    End Select
                End If
            Else
                ' With no selected row, for example after the grid was cleared, the empty layout
                ' is drawn.
                DesenharGridVazio(produtoDataGridView)

            End If
        Catch ex As Exception
            ' Errors are shown here rather than rethrown, so a failure in the layout methods never
            ' reaches the Catch in PreencheProdutoDataGrid, which calls this handler directly.
            MessageBox.Show(Me, ex.Message, "Erro produtoDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
