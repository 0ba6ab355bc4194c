' Builds the PRA111 "Débitos Assinatura" text report for the client in publica.oCliDataRow. Pra111
' takes its SQL from MontaStringSQL, binds status, client, consumer and date parameters to the
' shared oSqlCMD, and reads the rows into oTable through oAdoSeven. It then fills sBuffer with
' CAB= header lines, one line per sale grouped by consumer name with a footer for each consumer,
' and closing sub-total, overdue and grand-total lines. The buffer is written to the stream opened
' by AbreArqRPF, which is then closed, and the file is handed to SReport.EnvImp. The running
' totals live in module fields, so Pra111 zeroes them on every call.
Imports Auxiliares.Publicas

Partial Public Module Publicas

#Region "Relatorios"
#End Region
#Region "Vars Prazo"
#End Region

    ''' <summary>
    ''' Amounts used by Pra111. dAux1, dAux2 and dAux3 hold the current row's VLR_VENDA, DESCONTO
    ''' and VLR_PAGAMENTO, negated on returns. dAux4, dAux5 and dAux6 sum those three over all rows
    ''' for the Sub-Total and Total Geral lines.
    ''' </summary>
    Private dAux1,
            dAux2,
            dAux3,
            dAux4,
            dAux5,
            dAux6 As Decimal

#Region "Relatorios"

#End Region

#Region "Relatorios"

#Region "Pra111"

    ''' <summary>
    ''' iCount selects the ttRelatorio entry and is also passed to MontaStringSQL. The incoming
    ''' value of iCount2 is replaced by the row loop. dtDiasAtraso drives the overdue line and the
    ''' Total Geral interest. fs is closed here on success and on error, so the caller must not
    ''' reuse it.
    ''' </summary>
    Private Sub Pra111(oRetorno As String, iCount As Integer, iCount2 As Integer, dtDiasAtraso As TimeSpan, vendaDataGridView As DataGridView, fs As IO.FileStream, ByRef oTela As IWin32Window)
        Dim sConsumidorAtual As New String(String.Empty)
        Dim sPeriodo As New String(String.Empty)
        ' dJuros receives one row's interest from clsPrazo.DiasPrazo. dTotJuros and dTotPagto sum
        ' interest and payments for the current consumer and are zeroed at every consumer footer.
        Dim dJuros, dTotJuros, dTotPagto As Decimal
        Try
            ' The accumulators are module fields added to with +=. Without this reset, a second
            ' report would start from the previous report's totals.
            dAux1 = 0
            dAux2 = 0
            dAux3 = 0
            dAux4 = 0
            dAux5 = 0
            dAux6 = 0
            ' Stores oRetorno in sOrdem of entry iCount before MontaStringSQL builds sSQL from
            ' that entry.
            ttRelatorio(iCount).sOrdem = oRetorno
            sNroVda = String.Empty
            MontaStringSQL(iCount, sSQL, vendaDataGridView, oTela)
            If publica.oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDepDataRow("COD_CONSUMIDOR"))
            ElseIf publica.oDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDataRow("COD_CONSUMIDOR"))
            End If
            oSqlCMD.CommandText = sSQL
            oSqlCMD.Connection = Conexao.GenericCommand.GenericConnection
            oSqlCMD.Parameters.Clear()
            ' When COD_TIPO_CLIENTE is "1", the query uses status Q and flag N. Any other client
            ' type uses status A and flag S. @stsVenda2 is always D.
            If publica.oCliDataRow("COD_TIPO_CLIENTE") = "1" Then
                oSqlCMD.Parameters.AddWithValue("@stsVenda", "Q")
                oSqlCMD.Parameters.AddWithValue("@flagFaturavel", "N")
            Else
                oSqlCMD.Parameters.AddWithValue("@stsVenda", "A")
                oSqlCMD.Parameters.AddWithValue("@flagFaturavel", "S")
            End If
            oSqlCMD.Parameters.AddWithValue("@stsVenda2", "D")
            oSqlCMD.Parameters.AddWithValue("@codCliente", publica.oCliDataRow("COD_CLIENTE"))
            ' Date.MinValue means no bound. The start is bound from 00:00:00 and the end up to
            ' 23:59:59, so the whole last day is included.
            If publica.dateDe <> Date.MinValue Then
                oSqlCMD.Parameters.AddWithValue("@sDataInicio", oData.DToS(publica.dateDe) & " 00:00:00")
                sPeriodo &= oData.DToC(publica.dateDe)
            End If
            ' sPeriodo for the header: a start alone prints only the start date, an end alone
            ' prints "__/__/____ ate" and the end date, and no dates prints " Ate __/__/____".
            If publica.dateAte <> Date.MinValue Then
                oSqlCMD.Parameters.AddWithValue("@sDataFim", oData.DToS(publica.dateAte) & " 23:59:59")
                If sPeriodo = String.Empty Then
                    sPeriodo &= "__/__/____"
                End If
                sPeriodo = sPeriodo & " ate " & oData.DToC(publica.dateAte)
            ElseIf sPeriodo = String.Empty Then
                sPeriodo &= " Ate __/__/____"
            End If
            ' The dependent's dependent row takes priority over the dependent row. When neither
            ' has a consumer code, no @codConsumidor is bound.
            If publica.oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDepDataRow("COD_CONSUMIDOR"))
            ElseIf publica.oDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDataRow("COD_CONSUMIDOR"))
            End If
            Dim oErro As Exception = Nothing
            ' When GenericReadSql returns False, nothing is written and no message is shown.
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "COMPRAS", oErro, False) Then
                AbreArqRPF(sFile, fs)
                If oLoja.sFantasia IsNot Nothing Then
                    If sPeriodo = String.Empty Then
                        sPeriodo = "__/__/__ ate " & oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")))
                    End If
                    ' The store name takes 20 columns, then 10 spaces, then the period
                    ' right-aligned in 48, for a 78-character line. The title below is centred in
                    ' 45 columns.
                    sLinha1 = objSTR.PadR(oLoja.sFantasia, 20, " "c) & objSTR.Space(10) & objSTR.PadL("Posição de: " & sPeriodo, 48, " "c) & vbCrLf
                    sLinha2 = objSTR.PadR(oLoja.sPriTitle, 20, " "c) & objSTR.PadC("PRA111 - Débitos Assinatura", 45, " "c) & objSTR.Space(1) & "Geração : " & oData.DToC(Now) & vbCrLf
                Else
                    If sPeriodo = String.Empty Then
                        sPeriodo = "__/__/__ ate " & oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO")))
                    End If
                    sLinha1 = objSTR.PadR("SISTEMA WELSAREL", 20, " "c) & objSTR.Space(10) & objSTR.PadL("Posição de: " & sPeriodo, 48, " "c) & vbCrLf
                    sLinha2 = objSTR.PadR("", 20, " "c) & objSTR.PadC("PRA111 - Débitos Assinatura", 45, " "c) & objSTR.Space(1) & "Geração : " & oData.DToC(Now) & vbCrLf
                End If
                ' Company, payment percentage and due date come from the first row only. On an
                ' empty result this line throws, and the Catch shows the error.
                sLinha3 = "Empresa : " & objSTR.PadR(GetValueDBNull(oTable.Rows(0)("NOME_FANTASIA").ToString, String.Empty), 35, " "c) & " % Pagto: " & objSTR.PadL(GetValueDBNull(oTable.Rows(0)("PERCT_FATURA"), String.Empty), 6, " "c) & "         Venc: " & objSTR.PadR(GetValueDBNull(oTable.Rows(0)("DTA_VENCIMENTO"), "  /  /    "), 10, " "c) & vbCrLf
                sReplicate = objSTR.Replicate("_", 87) & vbCrLf
                sLinha4 = "Loja Orçame. Cód.Cli   Nome                 Data          Valor Descto     Total   A Pagar   " & vbCrLf
                sReplicate2 = objSTR.Replicate("_", 87) & vbCrLf
                ' Every header line carries the CAB= prefix; body lines added by the loop carry
                ' none.
                sBuffer = "CAB=" & sLinha1 & "CAB=" & sLinha2 & "CAB=" & sReplicate & "CAB=" & sLinha3 & "CAB=" & sReplicate2 & "CAB=" & sLinha4
                For iCount2 = 0 To oTable.Rows.Count - 1
                    oMsg.Refresh()
                    With oTable.Rows(iCount2)
                        ' Group breaks compare NOME_CONSUMIDOR with the previous row, so each
                        ' consumer's rows must arrive together from the query. A name that appears
                        ' again later opens a second group.
                        If sConsumidorAtual = String.Empty Then
                            sConsumidorAtual = .Item("NOME_CONSUMIDOR").ToString
                        End If
                        If sConsumidorAtual <> .Item("NOME_CONSUMIDOR").ToString Then
                            ' Closes the previous consumer's group. It prints an Acrescimo line
                            ' only when interest was accrued, then a 10-dash rule after 80 spaces,
                            ' then payments plus interest computed as Double. For example,
                            ' payments of 120.00 and interest of 3.60 print 123.60.
                            If dTotJuros > 0 Then
                                sBuffer &= "Acrescimo: " & objSTR.Space(35) & "                        " & objSTR.PadL(objAUX.FormatDec(CStr(dTotJuros), 2, True), 24, " "c) & vbCrLf
                            End If
                            sBuffer &= objSTR.Space(80) & objSTR.PadL("-", 10, "-"c) & vbCrLf
                            sBuffer &= objSTR.PadL("_", 30, "_"c) & objSTR.Space(50) & objSTR.PadL(objAUX.FormatDec(CStr(CDbl(dTotPagto) + CDbl(dTotJuros.ToString)), 2, True), 10, " "c) & vbCrLf
                            sBuffer &= vbCrLf
                            dTotJuros = 0
                            dTotPagto = 0
                            sConsumidorAtual = .Item("NOME_CONSUMIDOR").ToString
                        End If
                        ' A row counts as a return when either STS_VENDA or STS_DEVOLUCAO is D, in
                        ' either case.
                        If .Item("STS_VENDA").ToString.ToUpper = "D" OrElse .Item("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                            dAux1 = CDec(GetValueDBNull(.Item("VLR_VENDA"), 0))
                            dAux1 = dAux1 * -1
                            dAux2 = CDec(GetValueDBNull(.Item("DESCONTO"), 0))
                            dAux2 = dAux2 * -1
                            dAux3 = CDec(GetValueDBNull(.Item("VLR_PAGAMENTO"), 0) * -1)
                            dAux4 += dAux1
                            dAux5 += dAux2
                            dAux6 += dAux3
                            ' On a return, Valor, Descto and Total print as negative, as they
                            ' count in the totals. For example, VLR_VENDA 50 with DESCONTO 5
                            ' prints -55.00, -5.00 and -50.00.
                            sBuffer &= objSTR.PadR(.Item("COD_LOJA").ToString, 5, " "c) & objSTR.PadR(.Item("NRO_VENDA").ToString, 8, " "c) & objSTR.PadR(.Item("COD_DEPENDENTE").ToString, 9, " "c) & " " & objSTR.PadR(.Item("NOME_CONSUMIDOR").ToString, 20, " "c) & " " & oData.DToC(CDate(.Item("DTA_HRA_VENDA"))) & objSTR.PadL(objAUX.FormatDec(CStr(dAux1 + dAux2), Almevik.ProPublicas.iCasasVlr, True), 9, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux2), 2, True), 7, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux1), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux3), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & vbCrLf
                        Else
                            dAux1 = CDec(GetValueDBNull(.Item("VLR_VENDA"), 0))
                            dAux2 = CDec(GetValueDBNull(.Item("DESCONTO"), 0))
                            dAux3 = CDec(GetValueDBNull(.Item("VLR_PAGAMENTO"), 0))
                            dAux4 += dAux1
                            dAux5 += dAux2
                            dAux6 += dAux3
                            ' Only non-return rows add to dTotPagto. The consumer footer therefore
                            ' leaves returns out, while dAux4 to dAux6 take them in as negatives.
                            dTotPagto += dAux3
                            sBuffer &= objSTR.PadR(.Item("COD_LOJA").ToString, 5, " "c) & objSTR.PadR(.Item("NRO_VENDA").ToString, 8, " "c) & objSTR.PadR(.Item("COD_DEPENDENTE").ToString, 9, " "c) & " " & objSTR.PadR(.Item("NOME_CONSUMIDOR").ToString, 20, " "c) & " " & oData.DToC(CDate(.Item("DTA_HRA_VENDA"))) & objSTR.PadL(objAUX.FormatDec(CStr(dAux1 + dAux2), Almevik.ProPublicas.iCasasVlr, True), 9, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux2), 2, True), 7, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux1), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux3), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & vbCrLf
                        End If
                        ' Per-row interest needs a positive JUROS_DIA on the first row, a client
                        ' with no DTA_VENCIMENTO, and a non-null DIAS_CARENCIA. The call uses the
                        ' client's own JUROS_DIA and DIAS_CARENCIA, the billing date, and the
                        ' row's sale date and VLR_PAGAMENTO. After the call, dJuros is added to
                        ' the consumer's interest.
                        If GetValueDBNull(oTable.Rows(0)("JUROS_DIA"), 0) > 0 AndAlso publica.oCliDataRow("DTA_VENCIMENTO") Is DBNull.Value AndAlso (publica.oCliDataRow("DIAS_CARENCIA") IsNot DBNull.Value OrElse GetValueDBNull(publica.oCliDataRow("DIAS_CARENCIA"), 0) > 0) Then
                            clsPrazo.DiasPrazo(dPrazo, CDec(publica.oCliDataRow("DIAS_CARENCIA")), oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), CDate(.Item("DTA_HRA_VENDA")), CDec(publica.oCliDataRow("JUROS_DIA")), CDec(.Item("VLR_PAGAMENTO")), dJuros)
                            dTotJuros += dJuros
                        End If
                        ' After the last row, the final consumer gets the same footer as at a name
                        ' change, because no later row triggers the break.
                        If iCount2 = oTable.Rows.Count - 1 Then
                            If dTotJuros > 0 Then
                                sBuffer &= "Acrescimo: " & objSTR.Space(35) & "                        " & objSTR.PadL(objAUX.FormatDec(CStr(dTotJuros), 2, True), 24, " "c) & vbCrLf
                            End If
                            sBuffer &= objSTR.Space(80) & objSTR.PadL("-", 10, "-"c) & vbCrLf
                            sBuffer &= objSTR.PadL("_", 30, "_"c) & objSTR.Space(50) & objSTR.PadL(objAUX.FormatDec(CStr(CDbl(dTotPagto) + CDbl(dTotJuros.ToString)), 2, True), 10, " "c) & vbCrLf
                            sBuffer &= vbCrLf
                            dTotJuros = 0
                            dTotPagto = 0
                        End If
                    End With
                Next
                sBuffer &= vbCrLf
                ' Both branches print the same Sub-Total: gross (value plus discount), discount,
                ' value and paid. A positive dPrazo only adds an Acrescimo line showing it.
                If dPrazo > 0 Then
                    sBuffer &= "Sub-Total: " & objSTR.Space(19) & "                        " & objSTR.PadL(objAUX.FormatDec(CStr(dAux4 + dAux5), Almevik.ProPublicas.iCasasVlr, True), 9, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux5), 2, True), 7, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux4), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux6), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & vbCrLf
                    sBuffer &= "Acrescimo: " & objSTR.Space(35) & "                        " & objSTR.PadL(objAUX.FormatDec(CStr(dPrazo), 2, True), 24, " "c) & vbCrLf
                Else
                    sBuffer &= "Sub-Total: " & objSTR.Space(19) & "                        " & objSTR.PadL(objAUX.FormatDec(CStr(dAux4 + dAux5), Almevik.ProPublicas.iCasasVlr, True), 9, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux5), 2, True), 7, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux4), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dAux6), Almevik.ProPublicas.iCasasVlr, True), 10, " "c) & vbCrLf
                End If
                ' The overdue line needs a positive JUROS_DIA on the first row, a client due date
                ' and at least one day late. It prints the days, the daily rate, their product as
                ' a percentage, and dAux6. For example, 3 days at 0.5 prints "3 dias", "0.5% /
                ' Dia" and 1.50.
                If GetValueDBNull(oTable.Rows(0)("JUROS_DIA"), 0) > 0 AndAlso publica.oCliDataRow("DTA_VENCIMENTO") IsNot DBNull.Value AndAlso dtDiasAtraso.Days > 0 Then
                    dAux5 = CDec(Math.Round((dAux4 - dAux5) * (dtDiasAtraso.Days * oTable.Rows(0)("JUROS_DIA") / 100), 2))
                    sBuffer &= " Atrasado: " & CStr(dtDiasAtraso.Days) & " dia" & IIf(dtDiasAtraso.Days > 1, "s", String.Empty) & "            " & oTable.Rows(0)("JUROS_DIA") & "% / Dia" & "       " & objSTR.PadL(objAUX.FormatDec(CStr(dtDiasAtraso.Days * oTable.Rows(0)("JUROS_DIA")), 2, True), 7, " "c) & "        " & objAUX.FormatDec(CStr(dAux6), Almevik.ProPublicas.iCasasVlr, True) & vbCrLf
                End If
                ' This test does not repeat the JUROS_DIA and due-date checks above. When late,
                ' the interest is dAux6 times days × JUROS_DIA / 100, passed through objAUX.Trunca
                ' at 2 places and then added to dAux6; dPrazo is not added. For example, 1000.00
                ' paid and 3 days at 0.5 give 15.00, so the total is 1015.00.
                If dtDiasAtraso.Days > 0 Then
                    Dim dTotalGeral As Decimal = 0
                    dTotalGeral = CDec(dAux6 * (dtDiasAtraso.Days * oTable.Rows(0)("JUROS_DIA")) / 100)
                    dTotalGeral = objAUX.Trunca(dTotalGeral, 2) + dAux6
                    sBuffer &= "Total Geral: " & objSTR.Space(67) & objSTR.PadL(objAUX.FormatDec(dTotalGeral.ToString, 2, True), 10, " "c)
                ElseIf dPrazo > 0 Then
                    sBuffer &= "Total Geral: " & objSTR.Space(67) & objSTR.PadL(objAUX.FormatDec(CStr(dAux6 + dPrazo), Almevik.ProPublicas.iCasasVlr, True), 10, " "c)
                Else
                    sBuffer &= "Total Geral: " & objSTR.Space(67) & objSTR.PadL(objAUX.FormatDec(CStr(dAux6), Almevik.ProPublicas.iCasasVlr, True), 10, " "c)
                End If
                ' The stream is flushed, closed and disposed before EnvImp receives sFile, so the
                ' file is complete when it is sent.
                osFile.AddText(fs, sBuffer)
                fs.Flush()
                fs.Close()
                fs.Dispose()
                Auxiliares.SReport.EnvImp("Relatório Gerado", "PRA101", sFile, oTela, Almevik.ProPublicas.sCodLoja)
            End If
        Catch ex As Exception
            ' Any failure closes the stream and shows the message. The caller receives no error
            ' back.
            If fs IsNot Nothing Then fs.Close()
            MessageBox.Show(ex.Message, "Erro Pra111", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#End Region

End Module
