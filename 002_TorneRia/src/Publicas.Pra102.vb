' Builds the PRA102 "Débitos Totalizados" text report for one client: it reads the client's
' billable sales within an optional date range, collapses them into one line per dependent, and
' writes header, detail and total lines to a report file that is then passed to SReport.EnvImp.
' Pra102 works almost entirely on module-level state it shares with the rest of Publicas: sSQL,
' oTable, oSqlCMD, the dAux accumulators, the sLinha strings, dPrazo and the selected client and
' dependent rows. Those rows and the date filters must be set before the call. MontaStringSQL has
' to run first because it fills sSQL. Rows must arrive grouped by COD_DEPENDENTE, since a
' dependent's line is written only when that code changes.
Imports Conexao.ADOSeven
Imports System.Data
Imports Conexao.GenericCommand
Imports Conexao.GenericResult
Imports ZenreRa
Imports ZenreRa.cLog
Imports Auxiliares
Imports Auxiliares.PrintReport
Imports Auxiliares.Publicas
Imports Auxiliares.TDialog
Imports Auxiliares.FrmShowAlert
Imports Almevik.ProPublicas
Imports System.IO
Imports Conexao

Partial Public Module Publicas

#Region " Pra102 - Débitos totalizados "


    ''' <summary>
    ''' iCount picks the ttRelatorio entry being produced. iCount2 and iQtdVda are passed ByVal and
    ''' serve as local working variables, so the caller never sees the loop index or the count.
    ''' iQtdVda continues from whatever value the caller passes. Colunas decides which columns
    ''' appear in the header, detail and total lines.
    ''' </summary>
    Private Sub Pra102(ByVal oRetorno As String, ByVal iCount As Integer, ByVal iCount2 As Integer, ByVal iQtdVda As Integer,
                       ByVal vendaDataGridView As DataGridView, ByVal fs As FileStream,
                       ByVal Colunas As DebitoTotalizado, ByRef oTela As IWin32Window)

        ' An empty result set reaches Rows(0) below and raises, which ends in the Catch message
        ' box. A False return from GenericReadSql skips the report with no message.
        Try
            'nome do relatório para arquivo de coordenadas
            ttRelatorio(iCount).sOrdem = oRetorno
            sNroVda = String.Empty
            sDtaVda = String.Empty
            sLinha1 = String.Empty

            ' These accumulators are module-level, so values left by an earlier report are cleared
            ' here. dAux1, dAux2 and dAux3 hold the current dependent's total, discount and amount
            ' to pay. dAux4, dAux5 and dAux6 hold the grand totals.
            dAux1 = 0
            dAux2 = 0
            dAux3 = 0
            dAux4 = 0
            dAux5 = 0
            dAux6 = 0
            daux7 = 0
            daux8 = 0

            ' MontaStringSQL fills sSQL, which is assigned to the command next. The parameter
            ' names below have to match the placeholders in that SQL.
            MontaStringSQL(iCount, sSQL, vendaDataGridView, oTela)

            oTable.Clear()

            oSqlCMD.CommandText = sSQL
            oSqlCMD.Connection = GenericConnection
            oSqlCMD.Parameters.Clear()

            oSqlCMD.Parameters.AddWithValue("@codCliente", oCliDataRow("COD_CLIENTE"))
            ' Both sale statuses are bound: "A" and "D". Rows marked "D" are later counted as
            ' negative amounts.
            oSqlCMD.Parameters.AddWithValue("@stsVenda1", "A")
            oSqlCMD.Parameters.AddWithValue("@stsVenda2", "D")
            oSqlCMD.Parameters.AddWithValue("@flagFaturavel", "S")

            ' A consumer code on oDepDepDataRow takes priority over one on oDepDataRow. If neither
            ' has a non-empty code, no @codConsumidor parameter is added.
            If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", oDepDepDataRow("COD_CONSUMIDOR"))
            ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", oDepDataRow("COD_CONSUMIDOR"))
            End If

            ' A Date equal to Nothing is the default value, which means "no limit". The start
            ' bound gets 00:00:00 and the end bound 23:59:59, so both boundary days are included
            ' in full.
            If dateDe <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataInicio", String.Concat(oData.DToS(dateDe), " 00:00:00"))
                sLinha1 = oData.DToC(dateDe)
            End If
            If dateAte <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataFim", String.Concat(oData.DToS(dateAte), " 23:59:59"))
                ' With both dates set, sLinha1 becomes "<start> Até <end>". With only the end date
                ' it is "Até <end>". The "Posição " prefix is added next.
                sLinha1 = IIf(sLinha1 <> String.Empty, String.Concat(sLinha1, " "), "") & "Até " & oData.DToC(dateAte)
            End If

            If sLinha1 <> String.Empty Then
                sLinha1 = String.Concat("Posição ", sLinha1)
            End If

            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "PRA102") Then

                If AbreArqRPF(sFile, fs) Then

                    ' First header line: the store name or a fixed fallback, padded to 20
                    ' characters, then a 40-space gap, then the period right-aligned in 33
                    ' characters.
                    If oLoja.sFantasia IsNot Nothing Then
                        sLinha1 = objStr.PadR(oLoja.sFantasia, 20) & " " & objStr.Space(40) & " " & _
                                  objStr.PadL(sLinha1.Trim, 33) & vbNewLine
                    Else
                        sLinha1 = objStr.PadR("SISTEMA KUIPER", 20) & " " & objStr.Space(40) & " " & _
                                  objStr.PadL(sLinha1.Trim, 33) & vbNewLine
                    End If

                    If oLoja.sFantasia IsNot Nothing Then
                        sLinha2 = objStr.PadR(oLoja.sPriTitle, 21) & " " & objStr.PadR("PRA102-Débitos Totalizados", 31) & " " & objStr.Space(13) & _
                                  "Geração: " & oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " " & oData.HorarioAtual & vbNewLine
                    Else
                        sLinha2 = objStr.PadR("", 21) & " " & objStr.PadR("PRA102-Débitos Totalizados", 31) & " " & objStr.Space(13) & _
                                  "Geração: " & oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " " & oData.HorarioAtual & vbNewLine
                    End If

                    ' The payment percentage is formatted with two decimals and right-aligned in 6
                    ' characters. For example, 85 becomes " 85.00".
                    sLinha3 = "Empresa: " & objStr.PadR(oCliDataRow("NOME_FANTASIA"), 40) & objStr.Space(27) _
                              & "% Pagamento: " & objStr.PadL(Format(oCliDataRow("PERCT_FATURA"), "##0.00"), 6) & vbNewLine

                    sReplicate = objStr.Replicate("_", 95) & vbNewLine

                    sLinha4 = String.Empty

                    ' Each header label plus its spaces is sized to match the width of the detail
                    ' field written for the same column. Removing or resizing one without the
                    ' other misaligns the report.
                    If Colunas.bCodigo Then
                        sLinha4 &= "Código" & Space(10)
                    End If

                    If Colunas.bNome Then
                        sLinha4 &= "Nome" & Space(28)
                    End If

                    If Colunas.bValor Then
                        sLinha4 &= Space(5) & "Valor" & Space(1)
                    End If

                    If Colunas.bDesconto Then
                        sLinha4 &= Space(2) & "Descto" & Space(1)
                    End If

                    If Colunas.bApagar Then
                        sLinha4 &= Space(1) & "A Pagar" & Space(1)
                    End If

                    If Colunas.bSaldo Then
                        sLinha4 &= Space(4) & "Saldo" & Space(1)
                    End If

                    If Colunas.bLimite Then
                        sLinha4 &= Space(2) & "Limite" & Space(1)
                    End If

                    sLinha4 &= vbNewLine

                    sReplicate2 = objStr.Replicate("_", 87) & vbNewLine

                    ' Each header line is prefixed with "CAB=", which marks it as a header in the
                    ' report file. Detail lines carry no prefix.
                    sBuffer = "CAB=" & sLinha1 & "CAB=" & sLinha2 & "CAB=" & sReplicate & _
                              "CAB=" & sLinha3 & "CAB=" & sReplicate2 & "CAB=" & sLinha4

                    ' The loop is seeded from the first row so that its first pass neither
                    ' triggers a dependent change nor adds the first sale again. The VALOR_TOTAL
                    ' and VLR_PAGAMENTO of row 0 are therefore added here, not inside the loop.
                    sCodDep = oTable.Rows(0)("COD_DEPENDENTE").ToString
                    sNroVda = oTable.Rows(0)("NRO_VENDA").ToString
                    sDtaVda = oData.DToST(CDate(oTable.Rows(0)("DTA_HRA_VENDA").ToString))

                    ' A null VALOR_TOTAL on the first row leaves dAux1 at zero.
                    If oTable.Rows(0)("VALOR_TOTAL") IsNot DBNull.Value Then

                        ' A row counts as a return when either STS_VENDA or STS_DEVOLUCAO is "D",
                        ' and its amounts are negated.
                        If oTable.Rows(0)("STS_VENDA").ToString.ToUpper = "D" OrElse oTable.Rows(0)("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                            dAux1 = oTable.Rows(0)("VALOR_TOTAL") * -1
                        Else
                            dAux1 = oTable.Rows(0)("VALOR_TOTAL")
                        End If
                    End If

                    If oTable.Rows(0)("STS_VENDA").ToString.ToUpper = "D" OrElse oTable.Rows(0)("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                        dAux3 = oTable.Rows(0)("VLR_PAGAMENTO") * -1
                    Else
                        dAux3 = oTable.Rows(0)("VLR_PAGAMENTO")
                    End If

                    For iCount2 = 0 To oTable.Rows.Count - 1

                        ' Refreshes the message window on every row so it stays responsive during
                        ' long reports.
                        oMsg.Refresh()

                        'Verificando a Existencia de Juros por dia depois da data de vencimento
                        If GetValueDBNull(oCliDataRow("JUROS_DIA"), 0) > 0 AndAlso
                            oCliDataRow("DTA_VENCIMENTO") Is DBNull.Value AndAlso
                            oTable.Rows(iCount2)("STS_VENDA").ToString <> "D" AndAlso
                            oTable.Rows(iCount2)("STS_DEVOLUCAO").ToString <> "D" Then

                            'categoria vitrine pode ter carencia, se tiver atribui o valor na variavel
                            If oCliDataRow("DIAS_CARENCIA") IsNot DBNull.Value AndAlso _
                            oCliDataRow("DIAS_CARENCIA") > 0 Then

                                ' calcula juros de todas as vendas depois da data de vencimento
                                clsPrazo.DiasPrazo(dPrazo, oCliDataRow("DIAS_CARENCIA"), _
                                 oData.DToS(drEmpresa("DTA_FATURAMENTO")), CDate(oTable.Rows(iCount2)("DTA_HRA_VENDA")), _
                                 oCliDataRow("JUROS_DIA"), oTable.Rows(iCount2)("VLR_PAGAMENTO"), 0)
                            End If
                        End If

                        ' The dependent-change check runs before the current row is accumulated,
                        ' so the line written here holds only the previous dependent's totals.
                        ' Code, name and limit are therefore read from row iCount2 - 1. After the
                        ' reset, the current row's values start the new dependent's totals.
                        If sCodDep <> oTable.Rows(iCount2)("COD_DEPENDENTE").ToString Then
                            ' iQtdVda counts written dependent lines, not individual sales.
                            iQtdVda += 1
                            dAux4 += dAux1
                            dAux5 += dAux2
                            dAux6 += dAux3

                            If Colunas.bCodigo Then
                                sBuffer &= objStr.PadR(oTable.Rows(iCount2 - 1)("COD_DEPENDENTE").ToString, 15) & Space(1)
                            End If

                            If Colunas.bNome Then
                                sBuffer &= objStr.PadR(oTable.Rows(iCount2 - 1)("NOME_CONSUMIDOR").ToString, 31) & Space(1)
                            End If

                            If Colunas.bValor Then
                                sBuffer &= objStr.PadL(Format(dAux1, "###,##0.00"), 10) & Space(1)
                            End If

                            If Colunas.bDesconto Then
                                sBuffer &= objStr.PadL(Format(dAux2, "#,##0.00"), 8)
                            End If

                            If Colunas.bApagar Then
                                sBuffer &= objStr.PadL(Format(dAux3, "##,##0.00"), 9)
                            End If

                            ' Saldo is the absolute difference between the limit and the amount to
                            ' pay. For example, a limit of 500 and 120 to pay gives 380, and 600
                            ' to pay gives 100.
                            If Colunas.bSaldo Then
                                sBuffer &= objStr.PadL(Format(Math.Abs(GetValueDBNull(oTable.Rows(iCount2 - 1)("VLR_LIMITE"), 0) - dAux3), "##,##0.00"), 10)
                            End If

                            If Colunas.bLimite Then
                                sBuffer &= objStr.PadL(Format(GetValueDBNull(oTable.Rows(iCount2 - 1)("VLR_LIMITE"), 0), "##,##0.00"), 9)
                            End If

                            sBuffer &= vbNewLine

                            dAux1 = 0 'Total de uma Venda
                            dAux2 = 0 'Desconto
                            dAux3 = 0 'Vlr_Pagamento

                            sCodDep = oTable.Rows(iCount2)("COD_DEPENDENTE").ToString
                        End If

                        ' A discount is added once for each row, not once for each sale. Return
                        ' rows subtract it.
                        If oTable.Rows(iCount2)("DESCONTO") IsNot DBNull.Value AndAlso _
                           (oTable.Rows(iCount2)("STS_VENDA").ToString.ToUpper = "D" OrElse oTable.Rows(iCount2)("STS_DEVOLUCAO").ToString.ToUpper = "D") Then
                            dAux2 += Decimal.Parse(oTable.Rows(iCount2)("DESCONTO").ToString) * -1
                        ElseIf oTable.Rows(iCount2)("DESCONTO") IsNot DBNull.Value Then
                            dAux2 += Decimal.Parse(oTable.Rows(iCount2)("DESCONTO").ToString)
                        End If

                        ' A sale's total and payment are added only when the sale number, or its
                        ' date for the same number, differs from the last sale counted. This stops
                        ' repeated rows of one sale from being summed more than once.
                        If sNroVda <> oTable.Rows(iCount2)("NRO_VENDA").ToString OrElse _
                                       sNroVda = oTable.Rows(iCount2)("NRO_VENDA").ToString AndAlso _
                                       sDtaVda <> oData.DToST(CDate(oTable.Rows(iCount2)("DTA_HRA_VENDA").ToString)) Then

                            sNroVda = oTable.Rows(iCount2)("NRO_VENDA").ToString
                            sDtaVda = oData.DToST(CDate(oTable.Rows(iCount2)("DTA_HRA_VENDA").ToString))

                            If oTable.Rows(iCount2)("STS_VENDA").ToString.ToUpper = "D" OrElse oTable.Rows(iCount2)("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                                dAux3 += oTable.Rows(iCount2)("VLR_PAGAMENTO") * -1
                                dAux1 += oTable.Rows(iCount2)("VALOR_TOTAL") * -1
                            Else
                                dAux3 += oTable.Rows(iCount2)("VLR_PAGAMENTO")
                                dAux1 += oTable.Rows(iCount2)("VALOR_TOTAL")
                            End If
                        End If

                        ' The last row has no following dependent change to trigger its output, so
                        ' its line is written here. If the last row itself began a new dependent,
                        ' the previous dependent was already written at the change check.
                        If iCount2 = oTable.Rows.Count - 1 Then

                            iQtdVda += 1
                            dAux4 += dAux1
                            dAux5 += dAux2
                            dAux6 += dAux3

                            If Colunas.bCodigo Then
                                sBuffer &= objStr.PadR(oTable.Rows(iCount2)("COD_DEPENDENTE").ToString, 15) & Space(1)
                            End If

                            If Colunas.bNome Then
                                sBuffer &= objStr.PadR(oTable.Rows(iCount2)("NOME_CONSUMIDOR").ToString, 31) & Space(1)
                            End If

                            If Colunas.bValor Then
                                sBuffer &= objStr.PadL(Format(dAux1, "###,##0.00"), 10) & Space(1)
                            End If

                            If Colunas.bDesconto Then
                                sBuffer &= objStr.PadL(Format(dAux2, "#,##0.00"), 8)
                            End If

                            If Colunas.bApagar Then
                                sBuffer &= objStr.PadL(Format(dAux3, "##,##0.00"), 9)
                            End If

                            If Colunas.bSaldo Then
                                sBuffer &= objStr.PadL(Format(Math.Abs(GetValueDBNull(oTable.Rows(iCount2)("VLR_LIMITE"), 0) - dAux3), "##,##0.00"), 10)
                            End If

                            If Colunas.bLimite Then
                                sBuffer &= objStr.PadL(Format(GetValueDBNull(oTable.Rows(iCount2)("VLR_LIMITE"), 0), "##,##0.00"), 9)
                            End If

                            sBuffer &= vbNewLine

                        End If
                    Next

                    sBuffer &= vbNewLine
                    ' dPrazo is passed to clsPrazo.DiasPrazo in the loop. When it ends up
                    ' positive, it is shown as an extra charge and added to the A Pagar total.
                    If dPrazo > 0 Then
                        sBuffer &= objStr.PadR("Acrescimo:    ", 58) & objStr.PadL(Format(dPrazo, "###,##0.00"), 10) & vbNewLine
                    End If

                    'Totais de Todas as Vendas
                    sBuffer &= "Totais:    " & objStr.PadL(iQtdVda, 5) & objStr.Space(29)

                    If Colunas.bValor Then
                        sBuffer &= objStr.PadL(Format(dAux4, "#,###,##0.00"), QtdRelat)
                    End If

                    If Colunas.bDesconto Then
                        sBuffer &= objStr.PadL(Format(dAux5, "#,##0.00"), 10)
                    End If

                    If Colunas.bApagar Then
                        sBuffer &= objStr.PadL(Format(dAux6 + dPrazo, "###,##0.00"), 10)
                    End If

                    ' The whole report is built in memory and written to the file in one call. The
                    ' stream is then flushed and closed before the file is handed to
                    ' SReport.EnvImp.
                    osFile.AddText(fs, sBuffer)

                    fs.Flush()
                    fs.Close()
                    fs.Dispose()

                    ' ttRelatorio(iCount).sCodigo identifies the report to the sender, and sFile
                    ' is the file just written.
                    SReport.EnvImp("Relatório Gerado", ttRelatorio(iCount).sCodigo, sFile, oTela, sCodLoja)
                Else
                    MessageBox.Show("Problemas na Abertura do Arquivo para Geração do Relatório", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception

            ' Any error from the query, parsing or file output ends here, and the message is shown
            ' with the report name in the title.
            MessageBox.Show(ex.Message, "Erro Pra102", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

End Module
