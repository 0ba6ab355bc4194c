' Builds the text file for the PRA101 customer purchases report and sends it to the report
' printer. Pra101 builds a query through MontaStringSQL, adds parameters from the module's shared
' customer, dependant and date-range rows, and reads the result into oTable. It writes a header
' block, then one fixed-width line per sale (returns made negative), then sub-total, surcharge,
' late-interest and grand-total lines. The whole report is built in sBuffer and written to fs in a
' single call. The file is then closed and passed to SReport.EnvImp. It relies on shared module
' state (dAux1–dAux6, sBuffer, sLinha1–4, oSqlCMD, dPrazo) that it resets or overwrites on each
' run.
Imports System.IO
Imports Auxiliares
Imports Conexao.ADOSeven
Imports Conexao
Imports System.Windows.Forms
Imports ZenreRa
Imports AlmeVik

Partial Public Module Publicas

    Private Sub Pra101(oRetorno As String,
                       iCount As Integer,
                       iCount2 As Integer,
                       dtDiasAtraso As TimeSpan,
                       vendaDataGridView As DataGridView,
                       fs As FileStream,
                       ByRef oTela As IWin32Window)

        ' The period text starts as an empty string; the date checks below fill it, and the header
        ' code falls back to the billing date when it is still empty.
        Dim sPeriodo As String = New String(CType(String.Empty, Char()))

        Try

            ' These are module-level accumulators, so they are zeroed on every call to keep totals
            ' from an earlier report out of this one. dAux1–dAux3 hold the current row's sale
            ' value, discount and amount to pay; dAux4–dAux6 hold their running sums.
            dAux1 = 0
            dAux2 = 0
            dAux3 = 0
            dAux4 = 0
            dAux5 = 0
            dAux6 = 0
            ttRelatorio(iCount).sOrdem = oRetorno
            dtDiasAtraso = New TimeSpan
            sNroVda = String.Empty

            ' sSQL is passed to MontaStringSQL here and becomes the command text a few lines
            ' below.
            MontaStringSQL(iCount, sSQL, vendaDataGridView, oTela)

            If publica.oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDepDataRow.Item("COD_CONSUMIDOR"))
            ElseIf publica.oDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDataRow.Item("COD_CONSUMIDOR"))
            End If

            oSqlCMD.CommandText = sSQL
            oSqlCMD.Connection = GenericCommand.GenericConnection
            ' Clearing drops every parameter already on the shared command, so each parameter this
            ' query needs is added after this point.
            oSqlCMD.Parameters.Clear()

            ' A customer type of "1" selects sales with status Q that are not billable. Any other
            ' type selects status A with billable S. Status D is always passed as the second
            ' status.
            If publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = "1" Then
                oSqlCMD.Parameters.AddWithValue("@stsVenda", "Q")
                oSqlCMD.Parameters.AddWithValue("@flagFaturavel", "N")
            Else
                oSqlCMD.Parameters.AddWithValue("@stsVenda", "A")
                oSqlCMD.Parameters.AddWithValue("@flagFaturavel", "S")
            End If
            oSqlCMD.Parameters.AddWithValue("@stsVenda2", "D")
            oSqlCMD.Parameters.AddWithValue("@codCliente", publica.oCliDataRow.Item("COD_CLIENTE"))

            ' An unset Date equals Nothing (its minimum value), so each bound is added only when
            ' the user picked it. The start bound begins at 00:00:00 and the end bound runs to
            ' 23:59:59, so both whole days are included.
            If publica.dateDe <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataInicio", oData.DToS(publica.dateDe) & " 00:00:00")
                sPeriodo += oData.DToC(publica.dateDe)
            End If

            ' Period text cases: both dates give "start ate end". Only an end date gives
            ' "__/__/____ ate end". Only a start date leaves just the start date. Neither date
            ' gives " Ate __/__/____".
            If publica.dateAte <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataFim", oData.DToS(publica.dateAte) & " 23:59:59")

                If sPeriodo = String.Empty Then
                    sPeriodo += "__/__/____"
                End If

                sPeriodo += " ate " + oData.DToC(publica.dateAte)
            Else
                If sPeriodo = String.Empty Then
                    sPeriodo += " Ate __/__/____"
                End If
            End If

            ' The dependant's consumer code wins over the main dependant's code. If neither row
            ' has a non-empty code, no consumer parameter is added.
            If publica.oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDepDataRow.Item("COD_CONSUMIDOR"))
            ElseIf publica.oDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDataRow.Item("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDataRow.Item("COD_CONSUMIDOR"))
            End If

            ' The report file is opened only when the read succeeds. Otherwise the user gets a "no
            ' data" message and no file is touched.
            If oAdoSeven.GenericReadSql(oTable,
                                        oSqlCMD,
                                        "COMPRAS",
                                        Nothing,
                                        False) Then

                AbreArqRPF(sFile, fs)

                If oLoja.sFantasia IsNot Nothing Then

                    If sPeriodo = String.Empty Then
                        sPeriodo = oData.DToC(drEmpresa.Item("DTA_FATURAMENTO"))
                    End If

                    sLinha1 = objSTR.PadR(oLoja.sFantasia, 20, " ") + objSTR.Space(10) + objSTR.PadL("Posição de: " & sPeriodo, 48, " ") + vbNewLine
                    sLinha2 = objSTR.PadR(oLoja.sPriTitle, 20, " ") + objSTR.PadC("   PRA101 - Compras do Cliente", 45, " ") + objSTR.Space(1) + "Geração : " + oData.DToC(Date.Now) + vbNewLine

                Else

                    If sPeriodo = String.Empty Then
                        sPeriodo = "__/__/__ ate " & oData.DToC(drEmpresa.Item("DTA_FATURAMENTO"))
                    End If

                    sLinha1 = objSTR.PadR("SISTEMA WELSAREL", 20, " ") + objSTR.Space(10) + objSTR.PadL("Posição de: " & sPeriodo, 48, " ") + vbNewLine
                    sLinha2 = objSTR.PadR("", 20, " ") + objSTR.PadC("   PRA101 - Compras do Cliente", 45, " ") + objSTR.Space(1) + "Geração : " + oData.DToC(Date.Now) + vbNewLine

                End If
                ' Company name, payment percentage and due date come from the first result row
                ' only. A null due date prints as a blank date mask.
                sLinha3 = "Empresa : " + objSTR.PadR(GetValueDBNull(oTable.Rows(0).Item("NOME_FANTASIA").ToString, String.Empty), 35, " ") +
                                " % Pagto: " + objSTR.PadL(GetValueDBNull(oTable.Rows(0).Item("PERCT_FATURA"), String.Empty), 6, " ") +
                                "         Venc: " + objSTR.PadR(GetValueDBNull(oTable.Rows(0).Item("DTA_VENCIMENTO"), "  /  /    "), 10, " ") + vbNewLine
                sReplicate = objSTR.Replicate("_", 87) & vbNewLine
                sLinha4 = "Loja Orçame. Cód.Cli   Nome                 Data          Valor Descto     Total   A Pagar   " & vbNewLine
                sReplicate2 = objSTR.Replicate("_", 87) & vbNewLine

                ' Only header lines carry the CAB= prefix; detail and total lines are appended
                ' without it.
                sBuffer = "CAB=" + sLinha1 +
                          "CAB=" + sLinha2 +
                          "CAB=" + sReplicate +
                          "CAB=" + sLinha3 +
                          "CAB=" + sReplicate2 +
                          "CAB=" + sLinha4

                ' iCount2 is a parameter reused here as the loop counter.
                For iCount2 = 0 To oTable.Rows.Count - 1
                    oMsg.Refresh()
                    With oTable.Rows(iCount2)
                        ' A row counts as a return when either status column is "D". All three
                        ' amounts are negated so the return subtracts from the totals. Example:
                        ' sale 50, discount 5, pay 45 becomes -50, -5, -45. The line then shows
                        ' -55 (value plus discount), -5, -50 and -45.
                        If .Item("STS_VENDA").ToString.ToUpper = "D" OrElse .Item("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                            dAux1 = GetValueDBNull(.Item("VLR_VENDA"), 0)
                            dAux1 = dAux1 * -1
                            dAux2 = CDec(.Item("DESCONTO"))
                            dAux2 = dAux2 * -1
                            dAux3 = GetValueDBNull(.Item("VLR_PAGAMENTO"), 0) * -1

                            dAux4 += dAux1
                            dAux5 += dAux2
                            dAux6 += dAux3

                            sBuffer += objSTR.PadR(.Item("COD_LOJA").ToString, 5, " ") +
                                       objSTR.PadR(.Item("NRO_VENDA").ToString, 8, " ") +
                                       objSTR.PadR(.Item("COD_DEPENDENTE").ToString, 9, " ") + " " +
                                       objSTR.PadR(.Item("NOME_CONSUMIDOR").ToString, 20, " ") + " " +
                                       oData.DToC(.Item("DTA_HRA_VENDA")) +
                                       objSTR.PadL(objAux.FormatDec((dAux1 + dAux2), iCasasVlr, True), 9, " ") +
                                       objSTR.PadL(objAux.FormatDec(dAux2, 2, True), 7, " ") +
                                       objSTR.PadL(objAux.FormatDec(dAux1, iCasasVlr, True), 10, " ") +
                                       objSTR.PadL(objAux.FormatDec(dAux3, iCasasVlr, True), 10, " ") + vbNewLine
                        Else
                            ' A normal sale keeps its signs. The first amount column is sale plus
                            ' discount, then the discount, the sale value and the amount to pay.
                            dAux1 = GetValueDBNull(.Item("VLR_VENDA"), 0)
                            dAux2 = CDec(.Item("DESCONTO"))
                            dAux3 = GetValueDBNull(.Item("VLR_PAGAMENTO"), 0)

                            dAux4 += dAux1
                            dAux5 += dAux2
                            dAux6 += dAux3

                            sBuffer += objSTR.PadR(.Item("COD_LOJA").ToString, 5, " ") +
                                       objSTR.PadR(.Item("NRO_VENDA").ToString, 8, " ") +
                                       objSTR.PadR(.Item("COD_DEPENDENTE").ToString, 9, " ") + " " +
                                       objSTR.PadR(.Item("NOME_CONSUMIDOR").ToString, 20, " ") + " " +
                                       oData.DToC(.Item("DTA_HRA_VENDA")) +
                                       objSTR.PadL(objAux.FormatDec((dAux1 + dAux2), iCasasVlr, True), 9, " ") +
                                       objSTR.PadL(objAux.FormatDec(dAux2, 2, True), 7, " ") +
                                       objSTR.PadL(objAux.FormatDec(dAux1, iCasasVlr, True), 10, " ") +
                                       objSTR.PadL(objAux.FormatDec(dAux3, iCasasVlr, True), 10, " ") + vbNewLine
                        End If

                        ' The daily-rate test reads JUROS_DIA from the first result row, but
                        ' DiasPrazo is given the customer row's JUROS_DIA. The call runs per sale
                        ' only when the customer has no fixed due date and a grace-days value is
                        ' present. dPrazo is its first argument.
                        If GetValueDBNull(oTable.Rows(0).Item("JUROS_DIA"), 0) > 0 AndAlso
                           publica.oCliDataRow.Item("DTA_VENCIMENTO") Is DBNull.Value AndAlso
                           (Not publica.oCliDataRow.Item("DIAS_CARENCIA") Is DBNull.Value OrElse
                            GetValueDBNull(publica.oCliDataRow.Item("DIAS_CARENCIA"), 0) > 0) Then
                            clsPrazo.DiasPrazo(dPrazo,
                                               publica.oCliDataRow.Item("DIAS_CARENCIA"),
                                               oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                               .Item("DTA_HRA_VENDA"),
                                               publica.oCliDataRow.Item("JUROS_DIA"),
                                               .Item("VLR_PAGAMENTO"), 0)
                        End If
                    End With
                Next

                sBuffer += vbNewLine

                ' A positive dPrazo adds an Acrescimo line under the sub-total and is added to the
                ' grand total further down.
                If dPrazo > 0 Then
                    sBuffer += "Sub-Total: " + objSTR.Space(19) +
                               "                        " +
                               objSTR.PadL(objAux.FormatDec((dAux4 + dAux5), iCasasVlr, True), 9, " ") +
                               objSTR.PadL(objAux.FormatDec(dAux5, 2, True), 7, " ") +
                               objSTR.PadL(objAux.FormatDec(dAux4, iCasasVlr, True), 10, " ") +
                               objSTR.PadL(objAux.FormatDec(dAux6, iCasasVlr, True), 10, " ") + vbNewLine

                    sBuffer += "Acrescimo: " + objSTR.Space(35) +
                               "                        " +
                               objSTR.PadL(objAux.FormatDec(dPrazo, 2, True), 24, " ") + vbNewLine
                Else
                    sBuffer += "Sub-Total: " + objSTR.Space(19) +
                               "                        " +
                               objSTR.PadL(objAux.FormatDec((dAux4 + dAux5), iCasasVlr, True), 9, " ") +
                               objSTR.PadL(objAux.FormatDec(dAux5, 2, True), 7, " ") +
                               objSTR.PadL(objAux.FormatDec(dAux4, iCasasVlr, True), 10, " ") +
                               objSTR.PadL(objAux.FormatDec(dAux6, iCasasVlr, True), 10, " ") + vbNewLine
                End If

                ' The late line appears only with a positive daily rate, a customer due date and
                ' at least one day late. It shows the days, the daily rate, days times rate as a
                ' percentage, and the amount to pay.
                If GetValueDBNull(oTable.Rows(0).Item("JUROS_DIA"), 0) > 0 AndAlso
                   Not publica.oCliDataRow.Item("DTA_VENCIMENTO") Is DBNull.Value AndAlso
                   dtDiasAtraso.Days > 0 Then
                    dAux5 = Math.Round((dAux4 - dAux5) * ((dtDiasAtraso.Days * oTable.Rows(0).Item("JUROS_DIA")) / 100), 2)
                    sBuffer += " Atrasado: " & dtDiasAtraso.Days & " dia" & IIf(dtDiasAtraso.Days > 1, "s", String.Empty) & "            " & oTable.Rows(0).Item("JUROS_DIA") & "% / Dia" &
                                               "       " & objSTR.PadL(objAux.FormatDec(dtDiasAtraso.Days * oTable.Rows(0).Item("JUROS_DIA"), 2, True), 7, " ") & "        " &
                                               objAux.FormatDec(dAux6, iCasasVlr, True) & vbNewLine
                End If

                ' Late interest is the amount to pay times days times daily rate over 100,
                ' truncated to 2 decimals and added back. Example: 100 to pay, 3 days at 0.5%
                ' gives 1.5, so the total is 101.50.
                If dtDiasAtraso.Days > 0 Then
                    Dim total As Decimal

                    total = (dAux6 * (dtDiasAtraso.Days * oTable.Rows(0).Item("JUROS_DIA"))) / 100
                    total = objAux.Trunca(total, 2) + dAux6

                    sBuffer += "Total Geral: " + objSTR.Space(67) + objSTR.PadL(objAux.FormatDec(total.ToString, 2, True), 10, " ")
                Else
                    ' With no late days, the grand total is the amount to pay plus any surcharge
                    ' from DiasPrazo.
                    If dPrazo > 0 Then
                        sBuffer += "Total Geral: " + objSTR.Space(67) + objSTR.PadL(objAux.FormatDec((dAux6 + dPrazo), iCasasVlr, True), 10, " ")
                    Else
                        sBuffer += "Total Geral: " + objSTR.Space(67) + objSTR.PadL(objAux.FormatDec(dAux6, iCasasVlr, True), 10, " ")
                    End If
                End If

                ' The buffer is written in one call, then flushed and closed, so the file is
                ' complete before EnvImp reads it by name.
                osFile.AddText(fs, sBuffer)
                fs.Flush()
                fs.Close()
                fs.Dispose()

                ' The report code stored for this entry in ttRelatorio identifies the report sent
                ' with the generated file.
                SReport.EnvImp("Relatório Gerado", ttRelatorio(iCount).sCodigo, sFile, oTela, sCodLoja)
            Else
                MessageBox.Show(oTela, "Não Existe Dados Para Essa Seleção!", "ATenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' The stream is disposed on any failure so the file handle is released before the
            ' error is shown.
            If fs IsNot Nothing Then fs.Dispose()
            MessageBox.Show(ex.Message, "Erro Pra101", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
