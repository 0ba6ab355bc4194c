' Works out the amounts for a settlement form and records a title's new status. AtualizaValores
' resets the shared oValores amounts and the global balance, charge and interest fields, and reads
' the client's charge and daily-interest rates. It then calls AtualizaSaldoEncargoCompras, which
' sums the checked grid rows into purchases, balance, charge, returns and per-row late interest.
' AtualizaValores adds interest, surcharge and discount, fills the labels and checks the typed
' payment against the total. AtualizaTitulo stands apart and writes a status to the title held in
' TorneRia.Publicas.oTitulo.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Auxiliares.Auxiliar
Imports System.Math
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms
Imports TorneRia
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares


Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when CheckPagamento is set and the payment is accepted. When
    ''' CheckPagamento is False, or an error occurs, the function's implicit result is never
    ''' assigned and stays False.
    ''' </summary>
    Private Function AtualizaValores(ByVal CheckPagamento As Boolean) As Boolean

        Dim dPrazo As Decimal = 0, dJuros As Decimal = 0, dJurosDia As Decimal = 0, dTitulo As Decimal = 0
        Dim AtrasoInt As Integer

        Try
            ' These resets are needed because AtualizaSaldoEncargoCompras adds to
            ' oValores.dDevolucao with += and never zeroes it. Without them, returns would pile up
            ' on each recalculation.
            dEncPct = 0
            dGlobalEncargo = 0
            dGlobalSaldo = 0
            dGlobalJuros = 0
            oValores.dCompra = 0
            oValores.dSaldo = 0
            oValores.dEncargo = 0
            oValores.dAcresc = 0
            oValores.dDevolucao = 0
            ' A disabled surcharge box means no manual percentage, so its value is cleared before
            ' it enters the surcharge formula.
            If AcrescimoTextBox.Enabled = False Then
                AcrescimoTextBox.Text = String.Empty
                oValores.dAcrescPc = 0
            End If

            ' dEncPct must be loaded before the call below, because the sum routine uses it to set
            ' dGlobalEncargo for late rows.
            dEncPct = objAUX.GetValueDBNull(publica.oCliDataRow.Item("ENCARGOS"), 0)
            dJurosDia = objAUX.GetValueDBNull(publica.oCliDataRow.Item("JUROS_DIA"), 0)

            AtualizaSaldoEncargoCompras(oValores.dSaldo, oValores.dEncargo, oValores.dCompra, dTitulo, oValores.dPrazo)

            SaldoLabel.Text = String.Empty

            ' Builds the caption from what is present, for example "Saldo", "Encargo" or
            ' "Saldo/Encargo". "/Dev" is appended when returns exist.
            If oValores.dSaldo > 0 Or oValores.dEncargo > 0 Then

                SaldoLabel.Text = IIf(oValores.dSaldo > 0, "Saldo", "")
                If oValores.dSaldo <= 0 Then
                    SaldoLabel.Text &= IIf(oValores.dEncargo > 0, "Encargo", "")
                Else
                    SaldoLabel.Text &= IIf(oValores.dEncargo > 0, "/Encargo", "")
                End If

            End If

            If oValores.dDevolucao > 0 Then
                SaldoLabel.Text &= IIf(oValores.dDevolucao > 0, "/Dev", "")
                SaldoEncargoLabel.Text = objAUX.FormatDec(Trim(Str(oValores.dSaldo + oValores.dEncargo - oValores.dDevolucao)), 2, True)
            Else
                SaldoEncargoLabel.Text = objAUX.FormatDec(Trim(Str(oValores.dSaldo + oValores.dEncargo)), 2, True)
            End If

            ' Purchases plus balance plus charge form the base for the header-level interest and
            ' for the surcharge and discount percentages.
            dPrazo = oValores.dCompra + oValores.dSaldo + oValores.dEncargo

            ' Header-level lateness is computed only when the client has a due date. The per-row
            ' interest in AtualizaSaldoEncargoCompras runs only when that date is null, so at most
            ' one of the two interest sources is nonzero. With no due date, AtrasoInt stays 0.
            If Not publica.oCliDataRow.Item("dta_vencimento") Is DBNull.Value Then
                If Not publica.oCliDataRow.Item("dias_carencia") Is DBNull.Value Then
                    ' Days from the due date to the company billing date, minus the grace days;
                    ' for example, a due date 10 days before billing with 3 grace days gives 7.
                    AtrasoInt = DateDiff(DateInterval.Day, oData.CToD(oData.DToC(publica.oCliDataRow.Item("dta_vencimento"))), Date.Parse(oData.DToC(drEmpresa.Item("DTA_FATURAMENTO"))), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) - publica.oCliDataRow.Item("dias_carencia")
                Else
                    AtrasoInt = DateDiff(DateInterval.Day, publica.oCliDataRow.Item("dta_vencimento"), drEmpresa.Item("DTA_FATURAMENTO"), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                End If
            End If

            If AtrasoInt > 0 Then

                ' Simple interest on the base: a daily rate of 0.1 for 7 days on 500.00 gives 0.7
                ' * 500 / 100 = 3.50.
                dJuros = dJurosDia * AtrasoInt
                dJuros = (dJuros * dPrazo) / 100
                dGlobalJuros = dJuros
                dPrazo += dJuros

            End If

            comprasLabel.Text = objAUX.FormatDec(Str(oValores.dCompra), 2, True)

            ' The discount applies to the base plus the surcharge. A base of 500 with 2% surcharge
            ' gives 10.00, and a 5% discount then gives 510 * 0.05 = 25.50.
            oValores.dAcresc = dPrazo * (oValores.dAcrescPc / 100)
            oValores.dDesc = (dPrazo + oValores.dAcresc) * (oValores.dDescPc / 100)

            PercentagemAcrescimoLabel.Text = objAUX.FormatDec(Str(oValores.dAcresc), 2, True) 'Acréscimo
            PercentagemDescontoLabel.Text = objAUX.FormatDec(Str(oValores.dDesc), 2, True) 'Desconto

            ' oValores.dPrazo still holds the per-row late interest from the sum routine. It is
            ' added to the total but kept out of the surcharge and discount bases.
            oValores.dTotal = dPrazo + oValores.dAcresc + oValores.dPrazo - oValores.dDesc

            ' When per-row interest exists, it becomes the interest value reported in dGlobalJuros
            ' and stored at the end.
            If oValores.dPrazo > 0 Then
                dJuros = oValores.dPrazo
                dGlobalJuros = dJuros
            End If

            ' With returns, dTotal stays gross and only the label shows the net amount. Without
            ' returns, dTotal is re-read from the label text so later comparisons use the
            ' displayed two-decimal value.
            If oValores.dDevolucao > 0 Then
                valorTotalLabel.Text = objAUX.FormatDec(Str(oValores.dTotal - oValores.dDevolucao), 2, True)
            Else
                valorTotalLabel.Text = objAUX.FormatDec(Str(oValores.dTotal), 2, True)
                oValores.dTotal = Val(valorTotalLabel.Text.Replace(",", "."))
            End If

            If CheckPagamento Then
                If PagamentoTextBox.Text <> String.Empty AndAlso Val(PagamentoTextBox.Text.Replace(".", "").Replace(",", ".")) > 0 Then

                    ' Here the returns are taken off dTotal, since the branch above left it gross.
                    If oValores.dDevolucao > 0 Then
                        oValores.dTotal -= oValores.dDevolucao
                    End If

                    oValores.dTotal = objAUX.FormatDec(Str(oValores.dTotal), 2, True)

                    ' sGrupo selects how the typed text is parsed. With ".", "1.234,56" becomes
                    ' "1234.56". With ",", "1,234.56" becomes "1234.56". Otherwise only a comma is
                    ' turned into a decimal point.
                    If sGrupo = "." Then
                        oValores.dPagamento = Val(PagamentoTextBox.Text.Replace(sGrupo, "").Replace(",", "."))
                    ElseIf sGrupo = "," Then
                        oValores.dPagamento = Val(PagamentoTextBox.Text.Replace(",", ""))
                    Else
                        oValores.dPagamento = Val(PagamentoTextBox.Text.Replace(",", "."))
                    End If

                    ' A partial payment is accepted only for CONVENIO clients. The unpaid rest
                    ' goes to dGlobalSaldo, and the charge is computed on the amount actually
                    ' paid.
                    If oValores.dPagamento < oValores.dTotal Then
                        If oTipoCliente = tipoClienteEnum.CONVENIO Then

                            dGlobalSaldo = oValores.dTotal - oValores.dPagamento
                            dGlobalEncargo = oValores.dPagamento * (dEncPct / 100)
                            AtualizaValores = True

                            PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dPagamento), 2, True)

                        Else
                            ' For any other client type, a partial payment is rejected and the
                            ' field is reset to the full total.
                            AtualizaValores = False
                            MessageBox.Show("Valor de PAGAMENTO Diferente do Valor a Receber Não é Permitido Para Clientes Tipo CONVÊNIO e CREDIÁRIO !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dTotal), 2, True) 'Valor Pagamento
                        End If

                    ElseIf oValores.dPagamento > oValores.dTotal Then

                        AtualizaValores = False
                        MessageBox.Show("Valor de Pagamento Supera Valor a Receber !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        If oValores.dDevolucao > 0 Then
                            PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dPagamento - oValores.dDevolucao), 2, True) 'Valor Pagamento
                        Else
                            PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dPagamento), 2, True) 'Valor Pagamento
                        End If

                    Else

                        ' An exact payment leaves dGlobalSaldo at 0. The charge is applied only
                        ' when the header-level lateness is positive.
                        dGlobalSaldo = oValores.dTotal - oValores.dPagamento
                        If AtrasoInt > 0 Then
                            dGlobalEncargo = oValores.dPagamento * (dEncPct / 100)
                        End If

                        AtualizaValores = True
                        PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dPagamento), 2, True)

                    End If
                Else
                    ' Covers empty text and amounts that parse to zero or less.
                    AtualizaValores = False
                    MessageBox.Show("Valor a Receber Inválido ou Vazio !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    If oValores.dDevolucao > 0 Then
                        PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dPagamento - oValores.dDevolucao), 2, True) 'Valor Pagamento
                    Else
                        PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dPagamento), 2, True) 'Valor Pagamento
                    End If

                End If
            Else
                ' Without payment checking, the payment field is pre-filled with the net total.
                If oValores.dDevolucao > 0 Then
                    PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dTotal - oValores.dDevolucao), 2, True) 'Valor Pagamento
                Else
                    PagamentoTextBox.Text = objAUX.FormatDec(Str(oValores.dTotal), 2, True) 'Valor Pagamento
                End If
            End If

            ' The final interest replaces the per-row amount in oValores.dPrazo, so the next call
            ' starts from a freshly summed value.
            oValores.dPrazo = dJuros

            ' When interest exists and no manual percentage was given, the interest is shown as
            ' the surcharge and converted to an equivalent rate.
            If oValores.dPrazo > 0 AndAlso oValores.dAcrescPc = 0 Then

                oValores.dPrazo = objAUX.FormatDec(oValores.dPrazo, 2, True)
                PercentagemAcrescimoLabel.Text = objAUX.FormatDec(Str(oValores.dPrazo), 2, True)

                If Decimal.Parse(comprasLabel.Text) > 0 Then
                    ' The rate is relative to purchases when they are positive, otherwise relative
                    ' to balance plus charge. For example, 5.00 of interest on 500.00 of purchases
                    ' gives 1.00.
                    oValores.dAcrescCalc = objAUX.FormatDec((100 * oValores.dPrazo) / Decimal.Parse(comprasLabel.Text), 2, True)
                ElseIf Decimal.Parse(SaldoEncargoLabel.Text) > 0 Then
                    oValores.dAcrescCalc = objAUX.FormatDec((100 * oValores.dPrazo) / Decimal.Parse(SaldoEncargoLabel.Text), 2, True)
                Else
                    oValores.dAcrescCalc = 0
                End If
                AcrescimoTextBox.Text = objAUX.FormatDec(oValores.dAcrescCalc, 2, True)

            ElseIf oValores.dAcrescPc > 0 Then
                AcrescimoTextBox.Text = objAUX.FormatDec(oValores.dAcrescPc, 2, True)
            End If

        Catch ex As Exception
            ' On any error, the message is shown and the result stays False.
            MessageBox.Show(Me, ex.Message, "Erro AtualizaValores", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oFuncao.Valor(Nothing, PagamentoTextBox.Text, 15, 2)
        End Try

        Return AtualizaValores

    End Function


    ''' <summary>
    ''' Totals the checked grid rows by TIPO into the ByRef outputs and fills lTituloVendas and
    ''' lVendasMarcadas. It also accumulates per-row late interest in dPrazo and returns in
    ''' oValores.dDevolucao. dtitulo is added to without being reset, so callers pass it in at zero.
    ''' The function either returns True or rethrows.
    ''' </summary>
    Private Function AtualizaSaldoEncargoCompras(ByRef dSaldo As Decimal, ByRef dEncargo As Decimal, ByRef dCompras As Decimal, ByRef dtitulo As Decimal, Optional ByRef dPrazo As Decimal = 0) As Boolean

        Dim iRow As Integer
        Dim bMarcar As Boolean = True
        dPrazo = 0
        Dim AtrasoInt As Integer = 0
        Dim nVendas As Integer = 0
        Dim nTitulo As Integer = 0
        Dim iAtraso As Integer = 0

        Try
            AtualizaSaldoEncargoCompras = True

            dEncargo = 0
            dSaldo = 0
            dCompras = 0

            ' Both lists are rebuilt on each call. lTituloVendas gets coluna1 of every checked
            ' row, while lVendasMarcadas gets it only for rows handled as sales.
            lTituloVendas.Clear()
            lVendasMarcadas.Clear()

            For iRow = 0 To vendaDataGridView.RowCount - 1

                With vendaDataGridView.Rows(iRow)

                    If CBool(.Cells("MARCAR").Value) Then

                        ' bMarcar stays True only if no row is checked; it drives the reset after
                        ' the loop.
                        bMarcar = False
                        lTituloVendas.Add(.Cells("coluna1").Value)

                        Select Case UCase(.Cells("TIPO").Value)

                            Case "E" 'Encargo

                                ' Formatting to two decimals and converting back rounds each
                                ' amount before it is added.
                                dEncargo += Format(vendaDataGridView.Rows(iRow).Cells("coluna2").Value, "#,###,##0.00")

                            Case "S" 'Saldo

                                dSaldo += Format(vendaDataGridView.Rows(iRow).Cells("coluna2").Value, "#,###,##0.00")

                                Try

                                    ' Per-row interest applies only when the client has a daily
                                    ' rate and no due date; coluna4 supplies the row's own date.
                                    If publica.oCliDataRow.Item("dta_vencimento") Is DBNull.Value AndAlso Not publica.oCliDataRow.Item("juros_dia") Is DBNull.Value Then

                                        AtrasoInt = 0
                                        AtrasoInt = oData.DifData(oData.CToDT(vendaDataGridView.Rows(iRow).Cells("coluna4").Value), drEmpresa.Item("DTA_FATURAMENTO")) 'Atraso em Dias

                                        ' Beyond the grace days, interest is (days - grace) *
                                        ' daily rate * amount / 100. For example, 12 days with 2
                                        ' grace days at 0.5 on 200.00 gives 10 * 0.5 * 200 / 100 =
                                        ' 10.00.
                                        If AtrasoInt > Val(publica.oCliDataRow.Item("dias_carencia").ToString.Replace(",", ".")) Then 'Dias de Carencia

                                            iAtraso = AtrasoInt - Val(publica.oCliDataRow.Item("dias_carencia").ToString.Replace(",", "."))
                                            atrasadoLabel.Enabled = True

                                            atrasadoLabel.Text = "Atrasado : " & iAtraso.ToString & " dia" &
                                                                IIf(iAtraso > 1, "s", "")

                                            dPrazo += (((AtrasoInt - Val(publica.oCliDataRow.Item("dias_carencia").ToString.Replace(",", "."))) * (publica.oCliDataRow.Item("juros_dia"))) * vendaDataGridView.Rows(iRow).Cells("coluna2").Value) / 100

                                            ' dGlobalEncargo is overwritten for each late row, so
                                            ' the last one processed wins. The same holds for
                                            ' atrasadoLabel.
                                            dGlobalEncargo = vendaDataGridView.Rows(iRow).Cells("coluna2").Value * (dEncPct / 100)

                                        Else
                                            atrasadoLabel.Enabled = False
                                            atrasadoLabel.Text = String.Empty
                                        End If
                                    End If

                                Catch ex As Exception
                                    MessageBox.Show(Me, ex.Message, "Erro AtualizaSaldoEncargoCompra", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End Try

                                nTitulo += 1

                            Case "D" 'Devolucao

                                ' Returns accumulate directly on oValores, relying on the caller
                                ' having zeroed it.
                                oValores.dDevolucao += .Cells("coluna2").Value

                            Case "T" 'Titulo

                                ' Titles count net of their DESCONTO cell toward both purchases
                                ' and the titles total.
                                dCompras += Format(.Cells("coluna2").Value - (objAUX.GetValueNothing(.Cells("DESCONTO").Value, 0)), "#,###,##0.00")
                                dtitulo += Format(.Cells("coluna2").Value - (objAUX.GetValueNothing(.Cells("DESCONTO").Value, 0)), "#,###,##0.00")
                                nTitulo += 1

                            ' Any other type is treated as a sale, with the same lateness rule as
                            ' balance rows.
                            Case Else

                                Try

                                    If publica.oCliDataRow.Item("dta_vencimento") Is DBNull.Value AndAlso Not publica.oCliDataRow.Item("juros_dia") Is DBNull.Value Then

                                        AtrasoInt = 0
                                        AtrasoInt = oData.DifData(oData.CToDT(vendaDataGridView.Rows(iRow).Cells("coluna4").Value), drEmpresa.Item("DTA_FATURAMENTO")) 'Atraso em Dias

                                        If AtrasoInt > Val(publica.oCliDataRow.Item("dias_carencia").ToString.Replace(",", ".")) Then 'Dias de Carencia
                                            iAtraso = AtrasoInt - Val(publica.oCliDataRow.Item("dias_carencia").ToString.Replace(",", "."))
                                            atrasadoLabel.Enabled = True
                                            atrasadoLabel.Text = "Atrasado : " & iAtraso.ToString & " dia" &
                                                                IIf(iAtraso > 1, "s", "")

                                            dPrazo += (((AtrasoInt - Val(publica.oCliDataRow.Item("dias_carencia").ToString.Replace(",", "."))) * (publica.oCliDataRow.Item("juros_dia"))) * vendaDataGridView.Rows(iRow).Cells("coluna2").Value) / 100

                                            dGlobalEncargo = vendaDataGridView.Rows(iRow).Cells("coluna2").Value * (dEncPct / 100)

                                        Else
                                            atrasadoLabel.Enabled = False
                                            atrasadoLabel.Text = String.Empty
                                        End If
                                    End If

                                    dCompras += Format(vendaDataGridView.Rows(iRow).Cells("coluna2").Value, "#,###,##0.00")
                                    lVendasMarcadas.Add(.Cells("coluna1").Value)

                                Catch ex As Exception
                                    MessageBox.Show(Me, ex.Message, "Erro AtualizaSaldoEncargoCompra", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Finally
                                    ' Counting in Finally means a sale row still counts even when
                                    ' its interest calculation fails.
                                    nVendas += 1
                                End Try

                        End Select
                    End If
                End With
            Next iRow

            ' With nothing checked, the manual surcharge percentage is cleared so it cannot apply
            ' to an empty selection.
            If bMarcar Then
                oValores.dAcrescPc = 0
                AcrescimoTextBox.Text = "0,00"
            End If

        Catch ex As Exception
            ' The error is rethrown with context and caught by AtualizaValores, whose handler
            ' shows it.
            Throw New Exception("Erro AtualizaSaldoEncargoCompras" & vbCrLf & ex.Message)
        Finally

            ' The counts are shown even when the loop fails partway.
            InformativoLabel.Text = "Venda(s): " & nVendas & " Titulo(s): " & nTitulo

        End Try
    End Function

    ''' <summary>
    ''' Writes statusTitulo to the shared current title, which is identified by its number, client
    ''' and generation date.
    ''' </summary>
    Private Sub AtualizaTitulo(ByVal statusTitulo As Char)
        Dim oComand As New GenericCommand
        Dim SQL As String = String.Empty
        Dim dDate As Date
        Try

            ' The command text is always built with "A". The requested status reaches the database
            ' only through @codEstadoTitulo.
            SQL = ComandoTxt.Atualiza_Titulo("A")

            dDate = TorneRia.Publicas.oTitulo.dtaGeracao
            ' The second date parameter is one day after the generation date.
            dDate = dDate.AddDays(1)

            With oComand
                .Parameters.Clear()
                .Connection = GenericCommand.GenericConnection
                .CommandText = SQL

                With .Parameters
                    .AddWithValue("@codEstadoTitulo", statusTitulo)
                    .AddWithValue("@NROTITULOFINANCEIRO", TorneRia.Publicas.oTitulo.nroTitulo)
                    .AddWithValue("@CODRELACIONADO", TorneRia.Publicas.oTitulo.codCliente)
                    .AddWithValue("@DTATITULOFINANCEIRO", oData.CToS(Convert.ToString(TorneRia.Publicas.oTitulo.dtaGeracao)))
                    .AddWithValue("@DTATITULOFINANCEIRO2", oData.CToS(Convert.ToString(dDate)))
                End With

                ' A False result from the helper is reported here; exceptions are caught below
                ' instead.
                If Not oADOSeven.GenericExecSqlNonQuery(oComand, True, False, True, True) Then
                    MessageBox.Show(Me, "Erro na Transação", "Erro AtuaizaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaTitulo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
