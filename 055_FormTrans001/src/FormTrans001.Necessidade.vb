' Turns selected rows of the product grid into store transfers and keeps the per-store detail tabs
' in step with the current grid row. Each grid row carries a quantity to transfer (QTD_PEDIDO) and
' a store (LOJAOR). MovTrans groups consecutive qualifying rows by that store into transfer
' headers and their items, and saves each group through GravaProdutos. NavegaGrid and
' PreencheCampos pick a row and a tab. The tab index comes from PegaLoja, and the labels are
' filled by PreenchePrimeiro for tab 0 or by PreencheTabPage for the others. NecessidadeLojas
' works out how much of one product each store other than a given one needs, from the per-store
' tables in _dsSelecao.
Imports Auxiliares
Imports Almevik.ProPublicas

Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the final GravaProdutos call succeeds. It returns False on an
    ''' exception, on a failed save when the store changes, or when no row has Sel checked and
    ''' QTD_PEDIDO &gt; 0; that last case also shows a warning.
    ''' </summary>
    Private Function MovTrans() As Boolean
        Dim bNovaTransf As Boolean
        ' The same key goes to InsertTrans and to every InsertTransProd call made for that
        ' header's group.
        Dim sChaveTrans As String = New String(String.Empty)
        Dim bExistem As Boolean
        Dim iSeqTransf As Integer

        Try

            MovTrans = False
            bNovaTransf = False
            bExistem = False
            ' An empty _sLojaOrigem is what makes the first qualifying row open a new transfer
            ' header.
            _sTransfer = String.Empty
            _sLojaOrigem = String.Empty

            ' The progress window is shown modeless with this form as owner. The Finally block
            ' closes it, so it also closes on Exit Function or an exception.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            _oMsg.Show(Me)

            For i = 0 To ProdutosDataGridView.Rows.Count - 1
                ' The text shows the zero-based grid index of the row being checked.
                _oMsg.lblMSG.Text = "Produto " & i
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                If ProdutosDataGridView.Rows(i).Cells("Sel").Value Then
                    If ProdutosDataGridView.Rows(i).Cells("QTD_PEDIDO").Value > 0 Then
                        bExistem = True
                        ' A header opens whenever LOJAOR differs from the previous qualifying
                        ' row's, so grid order decides grouping. For example, stores A, A, B, A
                        ' produce three transfers: A, B, A.
                        If _sLojaOrigem = String.Empty Then
                            _sLojaOrigem = ProdutosDataGridView.Rows(i).Cells("LOJAOR").Value
                            bNovaTransf = InsertTrans(sChaveTrans, i)
                            ' The item sequence restarts for each new header.
                            iSeqTransf = 0
                        ElseIf _sLojaOrigem <> ProdutosDataGridView.Rows(i).Cells("LOJAOR").Value Then
                            ' The previous group is saved before the next header opens. If that
                            ' save fails, the loop stops and no later rows are processed.
                            If Not GravaProdutos() Then
                                MovTrans = False
                                Exit Function
                            Else
                                _sTransfer = String.Empty
                                _sLojaOrigem = ProdutosDataGridView.Rows(i).Cells("LOJAOR").Value
                                bNovaTransf = InsertTrans(sChaveTrans, i)
                                iSeqTransf = 0
                            End If
                        End If

                        ' If InsertTrans returned False, that group's rows get no item records.
                        ' bExistem is still True, though, so GravaProdutos still runs at the end.
                        If bNovaTransf Then
                            InsertTransProd(i, sChaveTrans, iSeqTransf)
                        End If
                    End If
                End If
            Next

            ' The last group is never saved inside the loop, so this call saves it and sets the
            ' result.
            If bExistem Then
                MovTrans = GravaProdutos()
            Else
                MessageBox.Show(Me, "Não Há Itens Marcados para Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MovTrans = False
            MessageBox.Show(Me, ex.Message, "Erro MovTrans", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' sTipo "P" moves to the next row and "A" to the previous one. txtTrans and the row being left
    ''' go to AlimentaGrid before the selection moves.
    ''' </summary>
    Private Sub NavegaGrid(ByVal sender As Object, ByVal sTipo As String, ByRef txtTrans As TextBox)

        Dim iLoja As Integer = -1
        Dim sChaveSel As String = String.Empty
        Dim oTxt As TextBox
        Dim iAtual As Integer

        Try

            Dim iSel As Integer = Me.ProdutosDataGridView.CurrentRow.Index
            AlimentaGrid(-1, True, txtTrans, iSel)

            If sTipo = ("P") Then
                ' "P" on the last row runs the F12 button handler instead of moving.
                If ProdutosDataGridView.CurrentRow.Index = ProdutosDataGridView.Rows.Count - 1 Then
                    F12Button_Click(sender, New EventArgs)
                    Exit Sub
                End If
            Else
                iAtual = ProdutosDataGridView.CurrentRow.Index
            End If

            ' AndAlso binds tighter than OrElse, so this reads (not the last row and "P") or (not
            ' the first row and "A"). When no move is possible, iSel keeps its value and only row
            ' 0 is deselected.
            If iSel < ProdutosDataGridView.Rows.Count - 1 AndAlso sTipo = ("P") _
                        OrElse iSel > 0 AndAlso sTipo = ("A") Then
                'Incrementa o Codigo de Seleção antes de Navegar 
                With Me.ProdutosDataGridView
                    .Rows(iSel).Selected = False
                    If sTipo = ("P") Then
                        iSel += 1
                    Else
                        iSel -= 1
                    End If
                    .Rows(iSel).Selected = True
                    ' Setting CurrentCell makes the new row the CurrentRow that the next call
                    ' starts from.
                    .CurrentCell = .Rows(iSel).Cells(ColunasGrid.DESCRICAO)
                End With

            Else
                Me.ProdutosDataGridView.Rows(0).Selected = False

            End If

            ' If the tab name cannot be parsed, iLoja stays -1 and that value reaches
            ' PreencheTabPage.
            Call PegaLoja(iLoja)
            Me.PreencheTabPage(iSel, iLoja, False)
            ' Focus goes back to the quantity box with all of its text selected, so typing
            ' replaces the value.
            Me.TransferirTextBox.Select()
            TransferirTextBox.SelectionStart = TransferirTextBox.Text.Length
            TransferirTextBox.SelectAll()
            Exit Sub

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NavegaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds dtNecessidade with one row for each store whose need for sCodProd is positive.
    ''' Stores are the tables of _dsSelecao other than the one at position iLojaOrigem, which this
    ''' method never changes.
    ''' </summary>
    Private Sub NecessidadeLojas(ByRef dtNecessidade As DataTable, ByRef iLojaOrigem As Integer, ByVal sCodProd As String)

        Dim dQtaEstoque As Decimal
        Dim dVlrPmu As Decimal
        Dim dQtdNecessidade As Decimal
        Dim dQtaPendente As Decimal
        Dim dQtdEstMinimo As Decimal
        Dim dQtaDemandaCalculada As Decimal
        Dim dQtaDemandaInformada As Decimal
        Dim dQtaDemandaInfDia As Decimal
        Dim dQtaDemandaCaldia As Decimal
        Dim dQtaVlrCompra As Decimal
        Dim dQtdNecessidade2 As Decimal
        Dim dQtdNecessidade3 As Decimal
        Dim sDtultiVda As String
        Dim sDtultiCpr As String

        Try
            dtNecessidade = New DataTable
            ' Columns.Add with only a name creates String columns, so the values added below are
            ' stored as text and readers must convert them back.
            With dtNecessidade.Columns
                .Add("QTD_NECESSIDADE")
                .Add("COD_LOJA")
                .Add("QTA_ESTOQUE")
                .Add("QTA_PENDENTE")
                .Add("QTA_ESTOQUE_MINIMO")
                .Add("QTA_DEMANDA_INFORMADA")
                .Add("QTA_DEMANDA_CALCULADA")
                .Add("QTA_DEMANDA_INFORMADA_DIA")
                .Add("QTA_DEMANDA_CALCULADA_DIA")
                .Add("VALOR_COMPRA")
                .Add("VALOR_VENDA")
                .Add("DTA_ULTIMA_COMPRA")
                .Add("DTA_ULTIMA_VENDA")
                .Add("PMU")
                .Add("QTA_EMBALAGEM")
            End With

            ' The origin store is identified by its table position in _dsSelecao, not by a store
            ' code.
            For j = 0 To _dsSelecao.Tables.Count - 1
                If j <> iLojaOrigem Then
                    For i = 0 To _dsSelecao.Tables(j).Rows.Count - 1
                        With _dsSelecao.Tables(j).Rows(i)
                            ' Only the first matching row in each table is used; Exit For skips
                            ' the rest of that table.
                            If .Item("COD_PRODUTO") = sCodProd Then

                                dVlrPmu = .Item("VALOR_PMU")
                                dQtaDemandaCalculada = .Item("QTA_DEMANDA_CALCULADA")
                                dQtaDemandaInformada = .Item("QTA_DEMANDA_INFORMADA")
                                dQtaDemandaCaldia = .Item("QTA_DEMANDA_CALCULADA_DIA")
                                dQtaDemandaInfDia = .Item("QTA_DEMANDA_INFORMADA_DIA")
                                If .Item("QTA_EMBALAGEM") > 0 Then
                                    ' Dividing by QTA_EMBALAGEM gives a per-unit purchase value;
                                    ' with no package quantity the raw value is kept.
                                    dQtaVlrCompra = .Item("VALOR_COMPRA") / .Item("QTA_EMBALAGEM")
                                Else
                                    dQtaVlrCompra = .Item("VALOR_COMPRA")
                                End If
                                dQtaPendente = .Item("QTA_PENDENTE")
                                ' Need is the largest of three gaps: minimum stock, calculated
                                ' demand and informed demand, each minus stock. Example: minimum
                                ' 10, stock 4, calculated 15, informed 8 gives 6, 11 and 4, so the
                                ' need is 11.
                                dQtdNecessidade = .Item("QTA_ESTOQUE_MINIMO") - .Item("QTA_ESTOQUE")
                                dQtdNecessidade2 = dQtaDemandaCalculada - .Item("QTA_ESTOQUE")
                                dQtdNecessidade3 = dQtaDemandaInformada - .Item("QTA_ESTOQUE")

                                If dQtdNecessidade < dQtdNecessidade2 Then
                                    dQtdNecessidade = dQtdNecessidade2
                                End If
                                If dQtdNecessidade < dQtdNecessidade3 Then
                                    dQtdNecessidade = dQtdNecessidade3
                                End If
                                ' Only a positive need is divided by the package quantity,
                                ' converting it into packages. In the example, a package of 6
                                ' turns 11 into about 1.83.
                                If dQtdNecessidade > 0 Then
                                    If .Item("QTA_EMBALAGEM") > 0 Then
                                        dQtdNecessidade = dQtdNecessidade / .Item("QTA_EMBALAGEM")
                                    End If
                                End If
                                If dQtdNecessidade < 0 Then
                                    dQtdNecessidade = 0
                                End If

                                ' Unit "UN" or zero configured decimals rounds up, so 1.83 becomes
                                ' 2. Otherwise objAUX.Trunca cuts the value to iCasasQtd places.
                                If iCasasQtd = 0 Or .Item("COD_UNIDADE").ToString = "UN" Then
                                    dQtdNecessidade = Math.Ceiling(dQtdNecessidade)
                                Else
                                    dQtdNecessidade = objAUX.Trunca(dQtdNecessidade, iCasasQtd)
                                End If

                                ' A DBNull date becomes an empty string. Other dates are parsed
                                ' from their text with CDate and formatted by _oData.DToC.
                                If .Item("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                                    sDtultiCpr = _oData.DToC(CDate(.Item("DTA_ULTIMA_COMPRA").ToString))
                                Else
                                    sDtultiCpr = String.Empty
                                End If

                                If .Item("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                                    sDtultiVda = _oData.DToC(CDate(.Item("DTA_ULTIMA_VENDA").ToString))
                                Else
                                    sDtultiVda = String.Empty
                                End If

                                ' The same rounding rule is applied again, now also to the four
                                ' demand figures written to the result row.
                                If iCasasQtd = 0 Or .Item("COD_UNIDADE").ToString = "UN" Then
                                    dQtdNecessidade = Math.Ceiling(dQtdNecessidade)
                                    dQtaDemandaCalculada = Math.Ceiling(dQtaDemandaCalculada)
                                    dQtaDemandaInformada = Math.Ceiling(dQtaDemandaInformada)
                                    dQtaDemandaCaldia = Math.Ceiling(dQtaDemandaCaldia)
                                    dQtaDemandaInfDia = Math.Ceiling(dQtaDemandaInfDia)
                                Else
                                    dQtdNecessidade = objAUX.Trunca(dQtdNecessidade, iCasasQtd)
                                    dQtaDemandaCalculada = objAUX.Trunca(dQtaDemandaCalculada, iCasasQtd)
                                    dQtaDemandaInformada = objAUX.Trunca(dQtaDemandaInformada, iCasasQtd)
                                    dQtaDemandaCaldia = objAUX.Trunca(dQtaDemandaCaldia, iCasasQtd)
                                    dQtaDemandaInfDia = objAUX.Trunca(dQtaDemandaInfDia, iCasasQtd)
                                End If

                                If dQtdNecessidade < 0 Then
                                    dQtdNecessidade = 0
                                End If

                                ' Stores with zero need are left out, so an empty table means no
                                ' other store needs the product.
                                If dQtdNecessidade > 0 Then
                                    dtNecessidade.Rows.Add(New Object() {dQtdNecessidade,
                                                               .Item("COD_LOJA"),
                                                               .Item("QTA_ESTOQUE"),
                                                               .Item("QTA_PENDENTE"),
                                                               .Item("QTA_ESTOQUE_MINIMO"),
                                                               dQtaDemandaInformada,
                                                               dQtaDemandaCalculada,
                                                               dQtaDemandaInfDia,
                                                               dQtaDemandaCaldia,
                                                               dQtaVlrCompra,
                                                               .Item("VALOR_VENDA"),
                                                               sDtultiCpr,
                                                               sDtultiVda,
                                                               dVlrPmu,
                                                               .Item("QTA_EMBALAGEM")})
                                End If

                                Exit For
                            End If
                        End With

                    Next
                End If
            Next

        Catch ex As Exception
            ' After an error, the table keeps only the rows added before the failure.
            MessageBox.Show(Me, ex.Message, "Erro NecessidadeLojas", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    ''' <summary>
    ''' Drops the first 11 characters of the selected tab's Name and parses the rest as the store
    ''' index. For example, a name ending in "3" after those 11 characters gives 3. A shorter name
    ''' or a non-numeric rest shows an error and leaves iLoja unchanged.
    ''' </summary>
    Private Sub PegaLoja(ByRef iLoja As Integer)

        Try

            Dim sLoja As String = Me.LojaTabControl.SelectedTab.Name
            sLoja = sLoja.Substring(11)
            iLoja = Convert.ToInt32(sLoja)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutosDataGridView_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' With bPrimeiro, row 0 is used. Otherwise the current cell's row is used, but only while the
    ''' grid is enabled; when neither branch assigns iSel, it stays 0. iLoja indexes both
    ''' LojaTabControl.TabPages and _dsLoja.Tables, so the two must line up.
    ''' </summary>
    Private Sub PreencheCampos(ByVal bPrimeiro As Boolean, ByVal iLoja As Integer)

        Dim iSel As Integer
        Dim oRow As DataGridViewRow

        Dim bGrid As Boolean = False

        Try

            bGrid = Me.ProdutosDataGridView.Enabled

            If bPrimeiro = True AndAlso Me.ProdutosDataGridView.Rows.Count > 0 Then
                iSel = 0
            ElseIf bPrimeiro = False Then
                If bGrid = True Then
                    iSel = Me.ProdutosDataGridView.CurrentCell.RowIndex
                End If
            End If

            If iSel >= 0 AndAlso iSel < Me.ProdutosDataGridView.Rows.Count Then
                oRow = ProdutosDataGridView.Rows(iSel)
            End If
            If iSel >= 0 Then

                Me.DiasLabel.Text = _sNroDia & " / " & _sNroDiasVda
                Me.LojaTabControl.TabPages(iLoja).Text = "Loja " & _dsLoja.Tables(iLoja).TableName

                ' Tab 0 uses the form's own labels. Other tabs find their DscLojaLabel by name
                ' among that tab's controls.
                If iLoja = 0 Then
                    Me.DscLojaLabel.Text = _dsLoja.Tables(iLoja).TableName
                    Call PreenchePrimeiro(iSel, bGrid)
                Else
                    Me.LojaTabControl.TabPages(iLoja).Controls("DscLojaLabel").Text = _dsLoja.Tables(iLoja).TableName
                    Me.PreencheTabPage(iSel, iLoja, bGrid)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the destination-store columns (suffix LOJADEST) of grid row iSel into the first tab's
    ''' labels. Quantities use iCasasQtd decimals, margin uses 2 and prices use iCasasVlr.
    ''' </summary>
    Private Sub PreenchePrimeiro(ByVal iSel As Integer, ByVal bGrid As Boolean)

        Dim oRow As DataGridViewRow

        Try

            oRow = ProdutosDataGridView.Rows(iSel)

            ' The grid is enabled while its cells are read and then set back to bGrid. An
            ' exception in between skips that reset and leaves the grid enabled.
            Me.ProdutosDataGridView.Enabled = True
            Me.ProdutoLabel.Text = oRow.Cells("DESCRICAO").Value.ToString
            Me.EstoqueLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("ESTOQUELOJADEST").Value), iCasasQtd, True)
            Me.PendenteLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("PENDENTELOJADEST").Value), iCasasQtd, True)
            Me.FabricanteLabel.Text = oRow.Cells("FABRICANTE").Value.ToString
            Me.MargemLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("MARGEMLOJADEST").Value), 2, True)
            Me.Atributo1Label.Text = oRow.Cells("ATRIBUTO1").Value.ToString
            Me.Atributo2Label.Text = oRow.Cells("ATRIBUTO2").Value.ToString
            Me.DemandaLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("DEMANDACALCULADADIALOJADEST").Value), iCasasQtd, True)
            Me.DemMultLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("DEMANDACALCULADALOJADEST").Value), iCasasQtd, True)
            Me.LinhaLabel.Text = oRow.Cells("LINHA").Value
            Me.EmbalagemLabel.Text = oRow.Cells("EMBALAGEMLOJADEST").Value
            Me.AbcQtdLabel.Text = oRow.Cells("ABCQTDLOJADEST").Value.ToString
            Me.RankQtdLabel.Text = oRow.Cells("RANKINGQTDLOJADEST").Value.ToString
            Me.AbcVlrLabel.Text = oRow.Cells("ABCVLRLOJADEST").Value.ToString
            Me.RankVlrLabel.Text = oRow.Cells("RANKINGVLRLOJADEST").Value.ToString
            Me.InformadaLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("DEMANDAINFORMADADIALOJADEST").Value), iCasasQtd, True)
            Me.MinimoLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("ESTOQUEMINIMOLOJADEST").Value), iCasasQtd, True)
            Me.VlrCompraLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("VALORCOMPRALOJADEST").Value), iCasasVlr, True)
            VlrVendaLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("VALORVENDALOJADEST").Value), iCasasVlr, True)
            Me.dtCompraLabel.Text = oRow.Cells("ULTIMACOMPRALOJADEST").Value.ToString
            Me.dtVendaLabel.Text = oRow.Cells("ULTIMAVENDALOJADEST").Value.ToString
            Me.ExcessoLabel.Text = objAUX.FormatDec(CStr(oRow.Cells("EXCESSOLOJADEST").Value), iCasasQtd, True)
            'Transferir
            Me.TransferirTextBox.Text = objAUX.FormatDec(CStr(oRow.Cells("QTD_PEDIDO").Value), iCasasQtd, True)
            ' Shows LOJAOR, the same column MovTrans uses to group transfers.
            Me.DestinoLabel.Text = "Destino: " & oRow.Cells("LOJAOR").Value.ToString

            ProdutosDataGridView.Enabled = bGrid

            oRow = Nothing

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreenchePrimeiro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
