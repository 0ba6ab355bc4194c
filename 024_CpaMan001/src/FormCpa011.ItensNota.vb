' Handles the item grid of a purchase invoice form: matching a product against the lines already
' entered, loading the lines of a finalized invoice, logging per-line changes and switching which
' controls can be edited. Encontrou takes the product in drProduto and the quantity typed in
' RecebidoTextBox, picks the grid row to change, adjusts the form totals dItens, dDigitado and
' _totalQuantity, then recomputes that row's value and taxes. FormCpa011_Shown fills both the grid
' and dtNotaProd from the database. GravaOcorrencia later compares grid rows against dtNotaProd,
' so it needs that table loaded for the same invoice.
Imports System.Math
Imports FormCom001
Imports Conexao
Imports Conexao.ConexaoBanco
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.FormatVal
Imports Conexao.Util
Imports System.Data.SqlClient
Imports Conexao.SQLCommand.InsertCommand
Imports Conexao.SQLCommand.DeleteCommad
Imports Conexao.SQLCommand.UpdateCommand
Imports Conexao.SQLCommand.ExecCommand
Imports Conexao.SQLCommand.SelectCommand
Imports Almevik.ProPublicas
Imports Conexao.SQLCommand.ConsultCommand
Imports Produto_Etiqueta

Partial Public Class FormCpa011
    Inherits Form

    ''' <summary>
    ''' Looks for the product in drProduto among the grid rows by code and returns True when it
    ''' changed or matched a row. dqtd receives the row's new received quantity, and iPosicao
    ''' receives the index of a row with the same code, or -1. When bXml is set, a row matches only
    ''' if its CFOP also equals sCfop, and nothing is recalculated.
    ''' </summary>
    Private Function Encontrou(ByRef dqtd As Decimal, ByRef iPosicao As Integer, bXml As Boolean, sCfop As String) As Boolean

        'Verifica se Produto Já Foi Informado na Nota.
        Dim iLin As Integer
        Dim iLin1 As Integer
        Dim sSituacao As String = String.Empty
        Dim dItem As Decimal = 0
        Dim dDesconto As Decimal = 0
        Dim dValor As Decimal = 0
        Dim tbProd As New TextBox
        Dim dtItens As New DataTable
        Dim dRow As DataRow = Nothing
        Dim iRow As Integer = -1

        Try

            ' Outputs and the bCfop flag are reset on every call, so values from an earlier lookup
            ' never leak into this one.
            iPosicao = -1
            bCfop = False
            Encontrou = False

            If ProdutoNotaDataGridView.RowCount > 0 Then

                For iLin = 0 To ProdutoNotaDataGridView.RowCount - 1

                    ' Codes are trimmed on both sides, so padded database values still match the
                    ' grid text.
                    If Trim(drProduto.Item("cod_produto")) = Trim(ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value) Then
                        ' iPosicao is set before the CFOP check. In XML mode with no CFOP match,
                        ' it therefore ends on the last row with this code while the function
                        ' returns False.
                        iPosicao = iLin

                        If bXml = True Then
                            If sCfop <> Trim(ProdutoNotaDataGridView.Rows(iLin).Cells("CFOP").Value) Then
                                Continue For
                            Else
                                Encontrou = True
                                Exit For
                            End If
                        End If

                        ' The typed text is in Brazilian format, so dots are removed and the comma
                        ' becomes a dot before Val reads it: "1.234,50" becomes "1234.50", which
                        ' is 1234.5.
                        If Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then
                            If ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value > 0 Then
                                ' The question is asked only when a quantity is being added and
                                ' this row already has a received quantity. Otherwise the quantity
                                ' simply goes onto an existing row.
                                If MessageBox.Show(Space(15) + "Produto já Informado." + vbCrLf +
                                               "Deseja Adicionar Outro Registro Com Cfop Diferente?", "Atenção", MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                                    frmCfop = New FormCfop001
                                    frmCfop.ShowDialog()

                                    If Trim(frmCfop.CfopTextBox.Text) <> String.Empty Then
                                        ' bCfop takes the negation of what VerificaCfopB returns
                                        ' for this product and the CFOP chosen in the dialog. If
                                        ' the dialog is left empty, bCfop stays False.
                                        bCfop = Not VerificaCfopB(Trim(drProduto.Item("cod_produto")), Trim(frmCfop.CfopTextBox.Text), -1)
                                    End If

                                End If
                            End If
                        End If

                        ' Leaving here keeps Encontrou False, so no existing row is changed for
                        ' this product.
                        If bCfop = True Then Exit For

                        'Carrega Dados Nota do Produto
                        If dtItens.Columns.Count = 0 Then
                            ' Columns are added only on the first match, so dtItens is built
                            ' lazily and stays empty when the product is absent.
                            With dtItens.Columns
                                .Add("DSC_PRODUTO")
                                .Add("CFOP")
                                .Add("CODIGO")
                            End With
                        End If

                        ' The current row is the first grid row with this code, because the outer
                        ' loop stops at the first match. The inner loop then collects every later
                        ' row with the same code, one per CFOP line.
                        dtItens.Rows.Add(ProdutoNotaDataGridView.Rows(iLin).Cells("DESCRICAO").Value,
                                            ProdutoNotaDataGridView.Rows(iLin).Cells("CFOP").Value,
                                            ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value)

                        'if - Se produto tiver sido digitado outras vezes busca relacão dos demais itens.
                        For iLin1 = iLin + 1 To ProdutoNotaDataGridView.RowCount - 1

                            If Trim(drProduto.Item("cod_produto")) = Trim(ProdutoNotaDataGridView.Rows(iLin1).Cells("CODIGO").Value) Then
                                dtItens.Rows.Add(ProdutoNotaDataGridView.Rows(iLin1).Cells("DESCRICAO").Value,
                                            ProdutoNotaDataGridView.Rows(iLin1).Cells("CFOP").Value,
                                            ProdutoNotaDataGridView.Rows(iLin1).Cells("CODIGO").Value)
                            End If

                        Next

                        'If - Se Produto Tiver sido Digitado Outras Vezes.
                        If Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then

                            ' With two or more lines for the product, the user chooses one in a
                            ' browse window. If nothing is chosen, dRow is Nothing and iLin stays
                            ' on the first matching row.
                            If dtItens.Rows.Count > 1 Then
                                oBrowser = New Almevik.FormbrowsePrd
                                dRow = oBrowser.BrowseTable(dtItens, "Produto", "X", False, False, False, True, True, False, False)
                                If Not dRow Is Nothing Then
                                    For iLin1 = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                                        ' The chosen entry is mapped back to the first grid row
                                        ' with the same code and CFOP, and iLin is repointed to
                                        ' that row for all later updates.
                                        If Trim(dRow("CODIGO")) = Trim(ProdutoNotaDataGridView.Rows(iLin1).Cells("CODIGO").Value) _
                                            AndAlso Trim(dRow("CFOP")) = Trim(ProdutoNotaDataGridView.Rows(iLin1).Cells("CFOP").Value) Then
                                            iLin = iLin1
                                            Exit For
                                        End If
                                    Next

                                End If

                            End If

                            ' The row's old net value is kept, so only the difference is added to
                            ' dDigitado below.
                            dDesconto = ProdutoNotaDataGridView.Rows(iLin).Cells("LIQUIDO").Value

                            'Efetua Soma Qtd.
                            If ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value = 0 Then
                                ' _totalQuantity counts rows with a received quantity, so it grows
                                ' only when this row goes from zero to nonzero.
                                _totalQuantity += 1
                            End If

                            ' The typed amount is added to what the row already had. dItens grows
                            ' by exactly the typed amount, since the old received quantity is
                            ' subtracted back out.
                            dItem = Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) + ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value
                            dItens += dItem - ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value

                            ' The sum goes through a scratch TextBox so FormatVal.Valor can format
                            ' it to iCasasQtd decimals, and the formatted text is read back as the
                            ' decimal used for dqtd and the cell.
                            tbProd.Text = dItem
                            FormatVal.Valor(Nothing, tbProd, True, iCasasQtd)
                            dqtd = Convert.ToDecimal(tbProd.Text)
                            ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value = Convert.ToDecimal(tbProd.Text)

                            ' Example: old received 2, UNITARIO 10, old LIQUIDO 20, typed 3.
                            ' RECEBIDO becomes 5, dValor 50, and dDigitado grows by 50 − 20 = 30.
                            dValor = ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value * ProdutoNotaDataGridView.Rows(iLin).Cells("UNITARIO").Value

                            dDesconto = dValor - dDesconto
                            dDigitado += dDesconto

                        ElseIf Val(RecebidoTextBox.Text.Replace(".", "").Replace(",", ".")) = 0 Then

                            ' Same row choice as in the adding branch, so a zero clears the line
                            ' the user picks rather than always the first one.
                            If dtItens.Rows.Count > 1 Then
                                oBrowser = New Almevik.FormbrowsePrd
                                dRow = oBrowser.BrowseTable(dtItens, "Produto", "X", False, False, False, True, True, False, False)
                                If Not dRow Is Nothing Then
                                    For iLin1 = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                                        If Trim(dRow("CODIGO")) = Trim(ProdutoNotaDataGridView.Rows(iLin1).Cells("CODIGO").Value) _
                                            AndAlso Trim(dRow("CFOP")) = Trim(ProdutoNotaDataGridView.Rows(iLin1).Cells("CFOP").Value) Then
                                            iLin = iLin1
                                            Exit For
                                        End If
                                    Next

                                End If

                            End If

                            ' Typing zero clears the chosen row. Its received quantity leaves
                            ' dItens, its old LIQUIDO leaves dDigitado, and _totalQuantity
                            ' drops by one when the row had a received quantity.
                            dDesconto = ProdutoNotaDataGridView.Rows(iLin).Cells("LIQUIDO").Value
                            ' dValor is left at zero, so the tax block below is skipped and
                            ' LIQUIDO is written as zero again.
                            dValor = 0
                            dItens -= ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value

                            If ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value > 0 Then
                                _totalQuantity -= 1
                            End If

                            dqtd = 0

                            ' Zero is written through FormatDec, so cleared cells carry the same
                            ' decimal places as filled ones.
                            ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasQtd, True))
                            ProdutoNotaDataGridView.Rows(iLin).Cells("VALOR").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                            ProdutoNotaDataGridView.Rows(iLin).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                            ProdutoNotaDataGridView.Rows(iLin).Cells("IPI").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                            ProdutoNotaDataGridView.Rows(iLin).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))

                            dDigitado -= dDesconto
                        End If

                        ' Taxes are computed only for a positive value on rows whose taxation
                        ' label has code "T", and other rows keep their ICMS, IPI and SUBSTITUICAO cells. ICMS is the
                        ' value times the TRIBUTACAO percent: 62.50 × 18 / 100 = 11.25.
                        If dValor > 0 Then
                            'Somente Efetua Desconto de Tribuatado (Ipi, Icms).
                            If Trim(GetCodTab(CStr(ProdutoNotaDataGridView.Rows(iLin).Cells("TRIBUTADO").Value), "TRIBUTACAO", "", Nothing)) = "T" Then

                                dDesconto = dValor * ProdutoNotaDataGridView.Rows(iLin).Cells("TRIBUTACAO").Value / 100

                                ProdutoNotaDataGridView.Rows(iLin).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec(dDesconto, 3, True))

                                dDesconto = dValor * ProdutoNotaDataGridView.Rows(iLin).Cells("PIPI").Value / 100

                                ProdutoNotaDataGridView.Rows(iLin).Cells("IPI").Value = Convert.ToDecimal(objAUX.FormatDec(dDesconto, 3, True))

                                ' Substitution is charged only when the invoice has a substitution
                                ' percent and the row has a received quantity. Otherwise
                                ' SUBSTITUICAO keeps its old value.
                                If strNota.dPerSubs > 0 Then
                                    If ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value() > 0 Then
                                        dDesconto = dValor * strNota.dPerSubs / 100
                                        ProdutoNotaDataGridView.Rows(iLin).Cells("SUBSTITUICAO").Value = Convert.ToDecimal(objAUX.FormatDec(dDesconto, 3, True))
                                    End If
                                End If

                            End If

                            ' VALOR is rewritten only for a positive value. LIQUIDO below is
                            ' always rewritten with dValor.
                            ProdutoNotaDataGridView.Rows(iLin).Cells("VALOR").Value = Convert.ToDecimal(objAUX.FormatDec(dValor, iCasasVlr, True))
                        End If

                        ProdutoNotaDataGridView.Rows(iLin).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec(dValor, iCasasVlr, True))

                        ' Product data is written after the taxes; the product's IPI rate goes
                        ' to PIPI, as on a new line, and the IPI computed above stays.
                        ProdutoNotaDataGridView.Rows(iLin).Cells("ESTOQUE").Value = drProduto.Item("QTA_ESTOQUE")
                        ProdutoNotaDataGridView.Rows(iLin).Cells("PMU").Value = drProduto.Item("VALOR_PMU")
                        ProdutoNotaDataGridView.Rows(iLin).Cells("VENDA").Value = drProduto.Item("VALOR_VENDA")

                        ' The PIPI rate is replaced only after the IPI above has been computed
                        ' with the row's previous PIPI value.
                        ProdutoNotaDataGridView.Rows(iLin).Cells("PIPI").Value = Convert.ToDecimal(objAUX.FormatDec(drProduto("VALOR_IPI"), iCasasVlr, True))
                        ProdutoNotaDataGridView.Rows(iLin).Cells("EMBALAGEM").Value = drProduto("QTA_EMBALAGEM")
                        ProdutoNotaDataGridView.Rows(iLin).Cells("ALTERNATIVO").Value = (drProduto("COD_ALTERNATIVO")).ToString

                        Encontrou = True

                        ' AtualizaGridNota gets -1 when the current grid row is selected and 0
                        ' otherwise.
                        iRow = If(ProdutoNotaDataGridView.CurrentRow.Selected = True, -1, 0)
                        AtualizaGridNota(iRow)
                        ' Only the first matching row is handled per call.
                        Exit For

                    End If

                Next
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Encontrou", MessageBoxButtons.OK,
               MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Function

    ''' <summary>
    ''' Clears the screen on every show. Only for an invoice whose status label reads FINALIZADO
    ''' does it redraw the header, load the stored lines into the grid and dtNotaProd, and recompute
    ''' totals.
    ''' </summary>
    Private Sub FormCpa011_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim sSubs As String = String.Empty

        Try

            ' The screen is cleared first, so reopening a finalized invoice never appends to lines
            ' left from a previous one.
            Limpatela(True)

            If StatusLabel.Text = "FINALIZADO" Then

                _f2Pressed = False
                UF()
                DesenharNota()
                PreencheNota(drPedido)

                'Preenche DataGRid Nota de Produtos.
                dtNotaProd = New DataTable
                ' The query text depends on the order's COD_RELACIONA. Store, invoice number and
                ' order id are bound as parameters, not concatenated.
                oComando.CommandText = CommandManutencao.ProdutoNota(drPedido.Item("COD_RELACIONA").ToString)
                With oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja.Trim)
                    .AddWithValue("@NRONOTA", drPedido.Item("NRO_NOTA").ToString.Trim)
                    .AddWithValue("@IDEPEDIDO", drPedido.Item("IDE_PEDIDO").ToString.Trim)

                End With

                ' dtNotaProd is a form-level table and stays as the saved snapshot of the invoice
                ' lines. GravaOcorrencia compares the edited grid against it.
                If _adoSql.GenericReadSql(dtNotaProd, oComando, "Nota Produto", Nothing, True) Then
                    If dtNotaProd.Rows.Count > 0 Then

                        For iLin As Integer = 0 To dtNotaProd.Rows.Count - 1

                            With dtNotaProd.Rows(iLin)

                                ' Maps the one-letter taxation code to the label shown in the
                                ' grid. Encontrou later passes this label to GetCodTab and taxes a
                                ' row only when the code comes back as T. Unknown codes get an
                                ' empty label.
                                Select Case .Item("COD_TRIBUTACAO").ToString.ToUpper
                                    Case "F"
                                        sSubs = "SUBSTITUIÇÃO - FONTE"
                                    Case "I"
                                        sSubs = "ISENTO"
                                    Case "N"
                                        sSubs = "NÃO TRIBUTADO"
                                    Case "S"
                                        sSubs = "ISS"

                                    Case "T"
                                        sSubs = "TRIBUTADO"
                                    Case Else
                                        sSubs = ""

                                End Select

                                ' Values are added by position, so this order must follow the
                                ' grid's column order. VLR_ITEM fills three columns, and PIPI
                                ' takes the product's IPI rate, as on a new line.
                                ProdutoNotaDataGridView.Rows.Add(.Item("COD_PRODUTO"),
                                                               .Item("DSC_PRODUTO").ToString,
                                                               objAUX.FormatDec(.Item("QTD_PEDIDO"), iCasasQtd, True),
                                                               objAUX.FormatDec(.Item("VLR_DESC_TOTAL"), iCasasVlr, True),
                                                               objAUX.FormatDec(.Item("VLR_ITEM"), iCasasVlr, True),
                                                               objAUX.FormatDec(.Item("VLR_LIQUIDO"), iCasasVlr, True),
                                                               .Item("IDE_SEQFIS"),
                                                               sSubs,
                                                               objAUX.FormatDec(.Item("PER_TRIBUTACAO"), iCasasVlr, True),
                                                               objAUX.FormatDec(.Item("QTD_EMBALAGEM"), iCasasQtd, True),
                                                               .Item("COD_UNIDADE").ToString,
                                                               .Item("COD_SITUACAO").ToString,
                                                               objAUX.FormatDec(.Item("VLR_ITEM"), iCasasVlr, True),
                                                               objAUX.FormatDec(.Item("VLR_ICMS"), iCasasVlr, True),
                                                               objAUX.FormatDec(.Item("VLR_IPI"), iCasasVlr, True),
                                                               objAUX.FormatDec(.Item("VALOR_IPI"), iCasasVlr, True),
                                                               .Item("NRO_CFOP").ToString,
                                                               objAUX.FormatDec(.Item("VLR_SUBSTITUICAO"), iCasasVlr, True),
                                                               .Item("COD_ALTERNATIVO").ToString,
                                                               objAUX.FormatDec(.Item("QTA_ESTOQUE").ToString, iCasasQtd, True),
                                                               objAUX.FormatDec(.Item("VLR_PMU"), iCasasVlr, True),
                                                               objAUX.FormatDec(.Item("VLR_ITEM"), iCasasVlr, True),
                                                               Convert.ToDecimal(objAUX.FormatDec(.Item("PER_INTER_ESTADUAL"), iCasasVlr, True)),
                                                               Convert.ToDecimal(objAUX.FormatDec(.Item("PER_ESTADUAL"), iCasasVlr, True)),
                                                               .Item("FLAG_CONTROLE").ToString,
                                                               objAUX.FormatDec(.Item("VLR_COMPRA"), iCasasVlr, True), .Item("IDE_NOTA"))
                            End With

                        Next

                        ' Totals, item count and net value are computed only after every line is
                        ' in the grid, and focus goes to the product description for the next
                        ' entry.
                        AtuValor()
                        ItensLabel.Text = CStr(ProdutoNotaDataGridView.Rows.Count)
                        DscProdutoTextBox.Select()
                        DscProdutoTextBox.SelectAll()

                        CalcLiquido()

                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCpa011_Shown", MessageBoxButtons.OK,
               MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Logs one occurrence per changed line. Rows flagged A are compared with their saved line, and
    ''' rows flagged N are logged as new entries. Other flags are ignored.
    ''' </summary>
    Private Sub GravaOcorrencia()

        Try

            If ProdutoNotaDataGridView.Rows.Count > 0 Then

                For iLin As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1

                    ' A row flagged A is an existing line. Its saved version is found in
                    ' dtNotaProd by product code and fiscal sequence, where ORDEM holds
                    ' IDE_SEQFIS.
                    If ProdutoNotaDataGridView.Rows(iLin).Cells("FLAGPROD").Value = "A" Then

                        'Grava Ocorrencia
                        For iLin1 As Integer = 0 To dtNotaProd.Rows.Count - 1

                            If dtNotaProd.Rows(iLin1).Item("COD_PRODUTO") = ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value _
                                AndAlso dtNotaProd.Rows(iLin1).Item("IDE_SEQFIS") = ProdutoNotaDataGridView.Rows(iLin).Cells("ORDEM").Value _
                            Then

                                ' A received quantity above the ordered one is logged as an entry
                                ' and one below as an exit. When they are equal nothing is logged.
                                If CBool(CDec(ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value > dtNotaProd.Rows(iLin1).Item("QTD_PEDIDO"))) Then
                                    Registra_Ocor("Usuário Efetuou Entrada na Nota do Produto " & ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value,
                                     drEmpresa("DTA_FATURAMENTO"), sCodLoja, "I", ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value, Almevik.ProPublicas.sUser, Nothing)
                                    Exit For
                                ElseIf CBool(CDec(ProdutoNotaDataGridView.Rows(iLin).Cells("RECEBIDO").Value < dtNotaProd.Rows(iLin1).Item("QTD_PEDIDO"))) Then
                                    Registra_Ocor("Usuário Efetuou Saída na Nota do Produto " & ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value,
                                      drEmpresa("DTA_FATURAMENTO"), sCodLoja, "I", ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value, Almevik.ProPublicas.sUser, Nothing)
                                    Exit For
                                End If
                                ' Only the first saved line matching code and sequence is checked,
                                ' whatever the comparison gave.
                                Exit For
                            End If
                        Next
                    ElseIf ProdutoNotaDataGridView.Rows(iLin).Cells("FLAGPROD").Value = "N" Then
                        ' New lines have no saved counterpart, so each one is logged as an entry
                        ' of the product without any comparison.
                        Registra_Ocor("Usuário Adicionou Novo Item a Nota, Efetuando Assim Uma Entrada do Produto " &
                                      ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value, drEmpresa("DTA_FATURAMENTO"), sCodLoja, "I", ProdutoNotaDataGridView.Rows(iLin).Cells("CODIGO").Value, Almevik.ProPublicas.sUser, Nothing)

                    End If
                Next

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GravaOcorrencia", MessageBoxButtons.OK,
                  MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Enables or disables the function buttons and the item entry boxes together with bStatus.
    ''' When bF7 is True, the invoice header fields and F9Button get the opposite state, so header
    ''' and item entry are never editable at the same time.
    ''' </summary>
    Private Sub Habilita(bStatus As Boolean, bF7 As Boolean)
        Try
            F2AlternaButton.Enabled = bStatus
            F7DadosButton.Enabled = bStatus

            F8AlteraButton.Enabled = bStatus
            F9SairButton.Enabled = bStatus
            F12ConfirmaButton.Enabled = bStatus

            DscProdutoTextBox.Enabled = bStatus
            RecebidoTextBox.Enabled = bStatus

            ' F9Button is first forced on. With bF7 False it therefore always ends enabled,
            ' whatever bStatus is.
            If F9Button.Enabled = False Then
                F9Button.Enabled = True
            End If

            ' For example, Habilita(False, True) locks item entry and opens the header fields and
            ' F9Button for editing. Habilita(True, True) does the reverse.
            If bF7 = True Then
                F9Button.Enabled = Not bStatus
                CnpjTextBox.Enabled = Not bStatus
                InscricaoTextBox.Enabled = Not bStatus
                SerieTextBox.Enabled = Not bStatus
                ModeloTextBox.Enabled = Not bStatus
                UFComboBox.Enabled = Not bStatus
                DataMaskedTextBox.Enabled = Not bStatus
                EmissaoMaskedTextBox.Enabled = Not bStatus
                NotaTextBox.Enabled = Not bStatus
                VlrBrutoTextBox.Enabled = Not bStatus
                VlrDescTextBox.Enabled = Not bStatus
                VlrRepasseTextBox.Enabled = Not bStatus
                VlrLiquidoTextBox.Enabled = Not bStatus
                DescGeralTextBox.Enabled = Not bStatus
                RetidoTextBox.Enabled = Not bStatus
                VlrSubsTextBox.Enabled = Not bStatus
                SubstituidoTextBox.Enabled = Not bStatus
                VlrIPITextBox.Enabled = Not bStatus
                ModeloFreteTextBox.Enabled = Not bStatus
                FreteNotaTextBox.Enabled = Not bStatus
                VlrOutrosTextBox.Enabled = Not bStatus
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Limpatela", MessageBoxButtons.OK,
             MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
