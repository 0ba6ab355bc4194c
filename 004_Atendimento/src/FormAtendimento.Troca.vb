' Handles several steps of the order screen, all driven by the cells of ProdutoDataGridView, which
' are addressed by fixed column index. StatusCamposF6 switches a locked mode on and off.
' TelaEntrega opens the delivery screen. Troca spreads the total of some rows over the others as a
' proportional discount, and _bCalcTroca keeps that from running twice. Valor checks a typed unit
' price, and VerificaEndereco prints a slip per sector for quantities not yet printed and then
' records them in the database. State is shared through form fields such as _strOrcamento,
' _oComandoLocal, _drProd and _sComanda.
Imports System.IO
Imports System.Text
Imports TorneRia.publica
Imports Almevik.ProPublicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports PBM.ClassPBM
Imports Conexao.ADOSeven

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles the mode according to the button's current colour. Black means the mode is off, so
    ''' this call turns it on (blue, popup style); any other colour turns it off and restores the
    ''' black, standard look.
    ''' </summary>
    Private Sub StatusCamposF6()
        Try

            ' Status Campos F6
            _bF6 = (F6Button.ForeColor = Color.Black)
            If _bF6 Then
                F6Button.ForeColor = Color.MediumBlue
                F6Button.FlatStyle = FlatStyle.Popup
                _bF6 = True
            Else
                _bF6 = False
                F6Button.ForeColor = Color.Black
                F6Button.FlatStyle = FlatStyle.Standard
            End If

            ' Entering the mode locks the entry controls and the function keys and leaves the user
            ' in the grid, on column 14 of the first row.
            If _bF6 Then
                F2Button.Enabled = False
                F3Button.Enabled = False
                F4Button.Enabled = False
                F5Button.Enabled = False
                F7Button.Enabled = False
                F8Button.Enabled = False

                F11Button.Enabled = False
                F10Button.Enabled = False

                F12Button.Enabled = False
                FaltaButton.Enabled = False
                QtdTextBox.Enabled = False
                TrocaButton.Enabled = False
                EntregaButton.Enabled = False
                ProdutoTextBox.Enabled = False
                ValorTextBox.Enabled = False
                VlrSubTotalLabel.Enabled = False

                PerDescTextBox.Enabled = False
                ProdutoTextBox.Enabled = False
                NroVendaTextBox.Enabled = False

                SubsDetalheButton.Enabled = False

                ProdutoDataGridView.Select()
                ProdutoDataGridView.Focus()
                ' Rows(0) needs at least one grid row; with an empty grid this throws into the
                ' Catch below after the controls above are already disabled.
                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(14)
                ProdutoDataGridView.Rows(0).Cells(14).Selected = True

                PbmButton.Enabled = False
            Else
                ' Leaving the mode resets the screen and reloads the order into the grid, undoing
                ' the locked state.
                IniciaTelaOrcamento(False)
                FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)
            End If

        Catch ex As Exception
            ' Unlike the other methods here, errors are shown to the user instead of being
            ' rethrown.
            Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro StatusCamposF6", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TelaEntrega()
        Dim bHomeEntrega As Boolean
        Try
            ' Entrega receives _bFecha and the local bHomeEntrega; both are only inspected after
            ' it returns.
            FuncoesClass.Entrega(Me, _strOrcamento, _strEntrega, _bEndDep, _sOnline, _bFecha, bHomeEntrega, _oComandoLocal, False)
            ' Sair runs when _bFecha is set, but execution still continues into the client block
            ' below.
            If _bFecha Then
                Sair()
            End If

            ' The label shows "promotion / client name", or " / client name" when no promotion row
            ' is loaded, and then the client data is refreshed.
            If bHomeEntrega AndAlso Not oCliDataRow Is Nothing Then
                If Not _drPromocao Is Nothing Then
                    PromoLabel.Text = Trim(_drPromocao("DSC_PROMOCAO").ToString) & " / " & Trim(oCliDataRow("NOME_FANTASIA").ToString)
                Else
                    PromoLabel.Text = " / " & Trim(oCliDataRow("NOME_FANTASIA").ToString)
                End If
                DadosCliente()
            End If
        Catch ex As Exception
            Throw New Exception("Erro TelaEntrega" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rows with a value in column 70 have their column 30 totals (absolute values) converted into
    ''' a percentage of the column 15 total of the other rows, and that percentage is applied as a
    ''' discount to those other rows. Returns False only when the calculation was already done
    ''' (_bCalcTroca True); otherwise it returns True, even if nothing was distributed.
    ''' </summary>
    Private Function Troca(ByVal dTroca As Decimal) As Boolean
        Dim dTotGeralNaoSNGPC As Decimal = 0
        Dim dTotGeralSNGPC As Decimal = 0
        Dim dTotGeralSNGPC2 As Decimal = 0
        Dim dDescProp As Decimal = 0
        Dim dAux1 As Decimal = 0

        Try
            Troca = False
            If Not _bCalcTroca Then
                If ProdutoDataGridView.RowCount > 0 Then

                    For iL As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        With ProdutoDataGridView.Rows(iL)
                            ' Rows with no column 70 value form the base (column 15); the
                            ' remaining rows form the amount to distribute, with negative column
                            ' 30 values counted as positive.
                            If .Cells(70).Value Is Nothing OrElse .Cells(70).Value = String.Empty Then
                                dTotGeralNaoSNGPC += .Cells(15).Value
                            ElseIf (.Cells(30).Value < 0) Then
                                dTotGeralSNGPC += (.Cells(30).Value * -1)
                            Else
                                dTotGeralSNGPC += .Cells(30).Value
                            End If
                        End With
                    Next

                    ' With a zero base nothing is distributed and _bCalcTroca stays False, so the
                    ' next call tries again.
                    If dTotGeralNaoSNGPC > 0 Then

                        ' Percentage = amount * 100 / base, plus 0.004 before FormatDec cuts it to
                        ' two decimals. For example, 30.00 over a 400.00 base gives 7.5 + 0.004 =
                        ' 7.504, which becomes 7.50.
                        dDescProp = objAUX.FormatDec(CStr(((dTotGeralSNGPC * 100) / dTotGeralNaoSNGPC) + 0.004), 2, False)
                        Dim iL As Integer
                        For iL = 0 To ProdutoDataGridView.RowCount - 1
                            With ProdutoDataGridView.Rows(iL)

                                If .Cells(70).Value Is Nothing OrElse .Cells(70).Value = String.Empty Then
                                    ' A row without a discount gets the percentage in column 24
                                    ' and a per-unit value in column 27. With column 15 = 200,
                                    ' 7.5% and quantity 4: 15.00 / 4 = 3.75 per unit, adding 15.00
                                    ' to the distributed total. Column 14 must be nonzero or the
                                    ' division throws.
                                    If .Cells(24).Value = 0 Then
                                        .Cells(24).Value = dDescProp
                                        .Cells(27).Value = ((.Cells(15).Value * dDescProp) / 100) / .Cells(14).Value
                                        .Cells(27).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(27).Value, 2, True))
                                        dTotGeralSNGPC2 += (.Cells(27).Value * .Cells(14).Value)
                                    Else
                                        ' For rows that already have a discount, the new share is
                                        ' added to the existing per-unit value, and Cells(24) is
                                        ' recomputed as 100 * Cells(27) * Cells(14) / Cells(15).
                                        dAux1 = .Cells(27).Value
                                        .Cells(27).Value = ((.Cells(15).Value * dDescProp) / 100) / .Cells(14).Value + dAux1
                                        .Cells(27).Value = Convert.ToDecimal(objAUX.FormatDec(.Cells(27).Value, 2, True))

                                        .Cells(24).Value = (100 * .Cells(27).Value * .Cells(14).Value) / .Cells(15).Value

                                        ' Both branches add the size of the change in the per-unit
                                        ' value times the quantity, so dTotGeralSNGPC2 tracks only
                                        ' the newly distributed amount.
                                        If dAux1 > .Cells(27).Value Then
                                            dTotGeralSNGPC2 += ((dAux1 - .Cells(27).Value) * .Cells(14).Value)
                                        Else
                                            dTotGeralSNGPC2 += ((.Cells(27).Value - dAux1) * .Cells(14).Value)
                                        End If

                                    End If

                                    ' When column 26 is positive, column 24 is recalculated
                                    ' against column 12 instead: 3.75 * 100 / 50 = 7.5. Column 12
                                    ' must be nonzero.
                                    If .Cells(26).Value IsNot Nothing AndAlso .Cells(26).Value > 0 Then
                                        dAux1 = .Cells(12).Value
                                        dAux1 = (.Cells(27).Value * 100) / dAux1
                                        .Cells(24).Value = dAux1
                                    End If

                                End If

                                ' This applies to every row, including those with column 70 set. A
                                ' row with a quantity but a zero column 30 is given 0.01, and its
                                ' column 27 is reduced by 0.01 when positive.
                                If .Cells(30).Value = 0 AndAlso (.Cells(14).Value > 0) Then
                                    .Cells(30).Value = objAUX.FormatDec("0.01", 2, True)
                                    If .Cells(27).Value > 0 Then
                                        .Cells(27).Value -= 0.01
                                    End If
                                End If

                            End With
                        Next iL

                        ' Rounding each per-unit value to two decimals can leave the distributed
                        ' total off from the target. The difference is divided by the quantity of
                        ' the first row with a positive quantity whose column 30 exceeds it, and
                        ' added to that row's column 27. For example, target 30.00 and distributed
                        ' 29.98 leave 0.02, which over quantity 2 is +0.01 per unit. A negative
                        ' difference lowers the value. If no row qualifies, nothing is adjusted.
                        If dTotGeralSNGPC2 <> dTotGeralSNGPC Then
                            dAux1 = dTotGeralSNGPC - dTotGeralSNGPC2

                            For iL = 0 To ProdutoDataGridView.RowCount - 1
                                With ProdutoDataGridView.Rows(iL)
                                    If .Cells(14).Value > 0 Then
                                        If dAux1 < .Cells(30).Value Then
                                            dAux1 /= .Cells(14).Value
                                            .Cells(27).Value += dAux1
                                            Exit For
                                        End If
                                    End If
                                End With

                            Next

                            ProdutoDataGridView.Refresh()
                        End If

                        VerificaGrid(False, False, True)
                        ' The flag is set only after a successful distribution; later calls skip
                        ' straight to returning False.
                        _bCalcTroca = True

                    End If

                End If
                Troca = True
            End If

        Catch ex As Exception
            Throw New Exception("Erro Troca" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Validates the unit price typed for the current product, but only when F9Button is not
    ''' focused, a product row is loaded and a product code is present.
    ''' </summary>
    Private Sub Valor()
        Dim dPercDesc As Decimal
        Try
            If F9Button.Focused Then
            Else
                If Not _drProd Is Nothing Then
                    If Not ProdutoTextBox.Text.Trim() = String.Empty Then

                        ' A non-numeric or non-positive value is rejected and the field is
                        ' re-selected for correction.
                        If Not IsNumeric(ValorTextBox.Text) OrElse Convert.ToDecimal(ValorTextBox.Text) <= 0 Then
                            Windows.Forms.MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ValorTextBox.Select()
                        Else
                            ' A value above _dValorConfig is replaced by that limit and left
                            ' editable, so the user must confirm it again.
                            If Convert.ToDecimal(ValorTextBox.Text) > _dValorConfig Then
                                ValorTextBox.Enabled = True
                                ValorTextBox.Text = objAUX.FormatDec(_dValorConfig, iCasasVlr, True)
                                ValorTextBox.Select()
                            Else
                                ValorTextBox.Enabled = False
                                ValorTextBox.Text = objAUX.FormatDec(ValorTextBox.Text, iCasasVlr, True)

                                If Not _drProd Is Nothing Then
                                    ' Unless _sAlteraValorInf is "A", VerificaValor compares the
                                    ' catalogue price with the typed one and yields dPercDesc. A
                                    ' positive result turns the difference into a discount
                                    ' percentage and restores the catalogue price; otherwise the
                                    ' typed price overwrites VALOR_VENDA in _drProd.
                                    If Not _sAlteraValorInf = "A" Then
                                        FuncoesClass.VerificaValor(_drProd.Item("VALOR_VENDA"), Convert.ToDecimal(ValorTextBox.Text), dPercDesc)
                                    Else
                                        dPercDesc = 0
                                    End If
                                    If dPercDesc > 0 Then
                                        PerDescTextBox.Text = objAUX.FormatDec(dPercDesc, 2, True)
                                        ValorTextBox.Text = objAUX.FormatDec(_drProd.Item("VALOR_VENDA"), iCasasVlr, True)
                                    Else
                                        _drProd.Item("VALOR_VENDA") = Convert.ToDecimal(ValorTextBox.Text)
                                    End If

                                    ' The discount field is next when it is enabled; otherwise
                                    ' focus returns to the product field and PreencheProduto
                                    ' continues the item entry.
                                    If PerDescTextBox.Enabled Then
                                        PerDescTextBox.Focus()
                                        PerDescTextBox.SelectAll()
                                        PerDescTextBox.Select()
                                    Else
                                        ProdutoTextBox.Select()
                                        ProdutoTextBox.SelectAll()

                                        PreencheProduto()
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Valor" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rows whose key "column 68-column 106" matches a DSC_CHAVE in the configuration section are
    ''' grouped per key. For each key, a slip with the not-yet-printed quantities is written to a
    ''' file and copied to the destination in DSC_VALOR. Afterwards all printed-quantity updates run
    ''' as one batch. It always returns Nothing.
    ''' </summary>
    Private Function VerificaEndereco()
        Dim dt As New DataTable
        Dim dtSecao As New DataTable
        Dim sChaveAtual As String = String.Empty
        Dim sStr As String = String.Empty
        Dim sDir As String = String.Empty
        Dim sArq As String = String.Empty
        Dim sb As New StringBuilder
        Dim sbUpdate As New StringBuilder
        Dim sw As StreamWriter = Nothing
        Dim dr() As DataRow
        Dim bOK As Boolean
        Dim bItem As Boolean
        Dim sForecolor As Decimal
        Dim dQtd As Decimal
        Dim iSeqFis As Decimal
        Dim oCommand As Conexao.GenericCommand = New Conexao.GenericCommand

        Try

            ' Without any configured keys the method does nothing.
            dtSecao = ConfiguracaoSecao(Me, "Impressao Por Endereco", Almevik.ProPublicas.ConfiguracaoEnum.ServidorLocal, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local)
            If dtSecao.Rows.Count > 0 Then

                oCommand.Connection = _oComandoLocal.Connection

                dt.Columns.Add("COD_PRODUTO")
                dt.Columns.Add("DSC_PRODUTO")
                dt.Columns.Add("QTD_PEDIDO")
                dt.Columns("QTD_PEDIDO").DataType = GetType(System.Decimal)
                dt.Columns.Add("VLR_VENDA")
                dt.Columns("VLR_VENDA").DataType = GetType(System.Decimal)
                dt.Columns.Add("VLR_DESCONTO")
                dt.Columns("VLR_DESCONTO").DataType = GetType(System.Decimal)
                dt.Columns.Add("VLR_LIQUIDO")
                dt.Columns("VLR_LIQUIDO").DataType = GetType(System.Decimal)
                dt.Columns.Add("DSC_CHAVE")
                dt.Columns.Add("DSC_VALOR")
                dt.Columns.Add("QTD_IMPRIME")
                dt.Columns("QTD_IMPRIME").DataType = GetType(System.Decimal)
                dt.Columns.Add("IDE_SEQFIS")
                dt.Columns("IDE_SEQFIS").DataType = GetType(System.Int32)

                For iL As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                    With ProdutoDataGridView.Rows(iL)

                        sChaveAtual = .Cells(68).Value.ToString & "-" & .Cells(106).Value.ToString

                        dr = dtSecao.Select("DSC_SECAO = 'IMPRESSAO POR ENDERECO' AND DSC_CHAVE = '" & sChaveAtual & "'")
                        If dr.Count > 0 Then

                            ' sStr collects distinct keys as "k1;k2;". Prefixing ";" makes IndexOf
                            ' match whole keys only, so with sStr "1-2;" the key "1-2" is skipped
                            ' while "11-2" is still added.
                            If (";" & sStr).IndexOf(";" & sChaveAtual & ";") < 0 Then
                                sStr += sChaveAtual & ";"
                            End If

                            ' Non-numeric, null or non-positive values in column 21 become 0;
                            ' column 107 below is handled the same way.
                            If .Cells(21).Value IsNot Nothing AndAlso .Cells(21).Value IsNot DBNull.Value AndAlso objAUX.TestNumero(.Cells(21).Value) Then
                                If .Cells(21).Value > 0 Then
                                    sForecolor = .Cells(21).Value
                                Else
                                    sForecolor = 0
                                End If
                            Else
                                sForecolor = 0
                            End If

                            If .Cells(107).Value IsNot Nothing AndAlso .Cells(107).Value IsNot DBNull.Value AndAlso objAUX.TestNumero(.Cells(107).Value) Then
                                If .Cells(107).Value > 0 Then
                                    iSeqFis = .Cells(107).Value
                                Else
                                    iSeqFis = 0
                                End If
                            Else
                                iSeqFis = 0
                            End If

                            ' Values are placed by position, so QTD_IMPRIME receives iSeqFis
                            ' (column 107) and IDE_SEQFIS receives column 23.
                            dt.Rows.Add(New Object() {.Cells(2).Value.ToString, .Cells(3).Value.ToString, .Cells(14).Value, .Cells(12).Value, _
                                                      sForecolor, .Cells(30).Value, dr(0).Item("DSC_CHAVE").ToString, dr(0).Item("DSC_VALOR").ToString, iSeqFis, .Cells(23).Value})

                        End If

                    End With
                Next
                If dt.Rows.Count > 0 Then
                    ' The folder is relative to the current working directory, which may change at
                    ' run time.
                    sDir = CurDir() & "\Impressao\"
                    If Not Directory.Exists(sDir) Then Directory.CreateDirectory(sDir)

                    ' Occurs counts the separators, so the loop runs once per distinct key, and
                    ' RetString returns the (iK+1)th piece.
                    For iK As Integer = 0 To objSTR.Occurs(sStr, ";") - 1
                        sChaveAtual = objSTR.RetString(sStr, ";", iK + 1).Replace(";", "")

                        dr = dt.Select("DSC_CHAVE = '" & sChaveAtual & "'")

                        bItem = False

                        sb.Clear()
                        sb.AppendLine()
                        sb.AppendLine(objSTR.PadC("(MESA / CARTAO " & _sComanda & ")", 30, " "c))
                        sb.AppendLine()
                        sb.AppendLine(objSTR.PadR(_drVendedor.Item("DSC_USUARIO_SISTEMA").ToString, 22, " "c) & _oData.DToHS(Date.Now))
                        sb.AppendLine()
                        sb.AppendLine("  Qtde Produto")

                        For iM As Integer = 0 To dr.Count - 1
                            With dr(iM)
                                ' Only the part not yet printed is listed, while the update stores
                                ' the full ordered quantity. With 3 ordered and 1 printed, the
                                ' slip shows 2 and 3 is recorded, so a later run prints only new
                                ' increments.
                                dQtd = .Item("QTD_PEDIDO") - .Item("QTD_IMPRIME")
                                If dQtd > 0 Then
                                    bItem = True
                                    sb.AppendLine(objSTR.PadL(objAUX.FormatDec(dQtd, iCasasQtd, True), 6, " "c) & " " & objSTR.PadR(.Item("DSC_PRODUTO").ToString, 23, " "c))
                                    sbUpdate.AppendLine(ComandoClass.UpdateQtdImprime(sCodLoja, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, .Item("COD_PRODUTO").ToString, .Item("IDE_SEQFIS"), .Item("QTD_PEDIDO")))
                                End If
                            End With
                        Next

                        sb.AppendLine()
                        sb.AppendLine()
                        sb.AppendLine()
                        sb.AppendLine()
                        sb.AppendLine()

                        ' The file name is the key plus the user code, and any previous file with
                        ' that name is replaced.
                        sArq = sChaveAtual & _drVendedor.Item("COD_USUARIO_SISTEMA").ToString & ".ini"
                        If File.Exists(sDir & sArq) Then File.Delete(sDir & sArq)
                        sw = New StreamWriter(New FileStream(sDir & sArq, FileMode.Create), System.Text.Encoding.Default)
                        sw.WriteLine(sb.ToString)
                        sw.Close()

                        ' Copying to DSC_VALOR of the key's first row sends the slip; slips
                        ' without items are not copied. On failure the user may retry, and
                        ' answering No ends the loop. That key's updates are already in sbUpdate
                        ' and are still executed.
                        bOK = False
                        While Not bOK
                            Try
                                If bItem Then
                                    File.Copy(sDir & sArq, dr(0).Item("DSC_VALOR").ToString)
                                End If
                                bOK = True
                            Catch ex As IOException
                                If MessageBox.Show(Me, "Não Foi Possivel Imprimir no Setor " & sChaveAtual & "! Tenta Novamente?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                    bOK = True
                                End If
                            Catch ex As Exception
                                If MessageBox.Show(Me, ex.Message & vbNewLine & "Tenta Novamente?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                                    bOK = True
                                End If
                            End Try

                        End While
                    Next

                    ' All updates run in a single command after every key has been handled.
                    If sbUpdate.ToString <> String.Empty Then
                        oCommand.CommandText = sbUpdate.ToString
                        _oAdo.GenericExecSqlNonQuery(oCommand, True, False, True, True)
                    End If
                End If

            End If

            Return Nothing
        Catch ex As Exception
            Throw New Exception("Erro VerificaEndereco" & vbNewLine & ex.Message)
        Finally
            ' The writer is already closed on the normal path; this covers an exception raised
            ' between opening and closing it.
            If Not sw Is Nothing Then sw.Close()
        End Try
    End Function

End Class
