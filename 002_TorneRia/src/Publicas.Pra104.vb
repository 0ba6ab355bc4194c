' Builds the "PRA104 - Produtos Totalizados" report. It zeroes shared totals, has MontaStringSQL
' write the query into sSQL, binds the client, sale status, consumer and date-range parameters,
' and reads the rows into oTable. Header lines, one fixed-width line per product and a totals line
' are gathered in sBuffer and written through fs. The stream is then closed and the file is passed
' to SReport.EnvImp. Any exception is shown in a message box.
Imports Auxiliares
Imports Conexao
Imports Almevik

Partial Public Module Publicas

    ''' <summary>
    ''' iCount picks the ttRelatorio entry whose order is set to oRetorno and whose code goes to
    ''' EnvImp; fs is closed here on success and disposed on error.
    ''' </summary>
    Private Sub Pra104(ByVal oRetorno As String, ByVal iCount As Integer, ByVal iCount2 As Integer, ByVal vendaDataGridView As DataGridView, ByVal fs As System.IO.FileStream, ByRef oTela As IWin32Window)
        Dim sPosicaoDe As String = CStr(String.Empty)

        Try
            ' The totals are module-level, so they are zeroed on each run; otherwise a previous
            ' report's sums would carry into this report's totals line.
            dAux1 = 0
            dAux2 = 0
            dAux3 = 0
            dAux4 = 0
            dAux5 = 0
            dAux6 = 0
            daux7 = 0
            daux8 = 0
            ttRelatorio(iCount).sOrdem = oRetorno

            sNroVda = String.Empty
            ' MontaStringSQL fills sSQL, which becomes the command text below, so it must run
            ' first.
            MontaStringSQL(iCount, sSQL, vendaDataGridView, oTela)

            oSqlCMD.Parameters.Clear()
            oTable.Clear()

            oSqlCMD.Connection = GenericCommand.GenericConnection
            oSqlCMD.CommandText = sSQL

            oSqlCMD.Parameters.Clear()
            oSqlCMD.Parameters.AddWithValue("@codCliente", oCliDataRow("COD_CLIENTE"))

            ' Client type "1" filters sales with status "Q"; any other type uses "A".
            If oCliDataRow("COD_TIPO_CLIENTE") = "1" Then
                oSqlCMD.Parameters.AddWithValue("@stSVenda", "Q")
            Else
                oSqlCMD.Parameters.AddWithValue("@stSVenda", "A")
            End If

            ' The consumer in oDepDepDataRow wins over the one in oDepDataRow; if neither has a
            ' non-empty code, no @codConsumidor parameter is added.
            If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), CStr(String.Empty)) <> CStr(String.Empty) Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", oDepDepDataRow("COD_CONSUMIDOR"))
            ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), CStr(String.Empty)) <> CStr(String.Empty) Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", oDepDataRow("COD_CONSUMIDOR"))
            End If

            ' Inclui os parametros de faixas de datas
            If dateDe <> CDate(Nothing) Then
                ' The start date gets 00:00:00 and the end date 23:59:59, so both boundary days
                ' are fully included.
                oSqlCMD.Parameters.AddWithValue("@sDataInicio", oData.DToS(dateDe) & " 00:00:00")
                sPosicaoDe = sPosicaoDe & oData.DToC(dateDe)
            End If
            If dateAte <> CDate(Nothing) Then
                oSqlCMD.Parameters.AddWithValue("@sDataFim", oData.DToS(dateAte) & " 23:59:59")
                ' With only an end date, the range reads "__/__/____ ate " plus that date.
                If sPosicaoDe = CStr(String.Empty) Then
                    sPosicaoDe = sPosicaoDe & "__/__/____"
                End If
                sPosicaoDe = sPosicaoDe & " ate " & oData.DToC(dateAte)
            Else
                ' With neither date, the range text becomes " Ate __/__/____".
                If sPosicaoDe = CStr(String.Empty) Then
                    sPosicaoDe = sPosicaoDe & " Ate __/__/____"
                End If
            End If

            ' The report is written and sent only when the read returns True.
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "PRODUTOS", Nothing, True) Then

                AbreArqRPF(sFile, fs)
                If oLoja.sFantasia IsNot Nothing Then
                    ' When the store has a fantasy name, the header shows the billing date from
                    ' drEmpresa rather than the chosen range.
                    sLinha1 = objSTR.PadR(oLoja.sFantasia, 20, " "c) + objSTR.Space(10) + objSTR.PadL("Posição de: " + oData.DToC(drEmpresa("DTA_FATURAMENTO")), 48, " "c)
                    sLinha2 = oLoja.sPriTitle + "-PRA104 - Produtos Totalizados" + objSTR.Space(1) + "Geração : " + CStr(Now())
                    sReplicate = objSTR.Replicate("_", 78)
                Else
                    If sPosicaoDe = CStr(String.Empty) Then
                        sPosicaoDe = "__/__/__ ate " & oData.DToC(drEmpresa("DTA_FATURAMENTO"))
                    End If
                    sLinha1 = objSTR.PadR("Sistema Welsarel", 20, " "c) + objSTR.Space(10) + objSTR.PadL("Posição de: " + sPosicaoDe, 48, " "c)
                    sLinha2 = "PRA104 - Produtos Totalizados" + objSTR.Space(1) + "Geração : " + CStr(Now())
                    sReplicate = objSTR.Replicate("_", 78)
                End If
                sLinha3 = "Código        Produto                    Qtde      Bruto     Descto    Liquido"

                ' Each "CAB=" line is a header line; these four form the page header.
                sBuffer = "CAB=" + sLinha1 + CStr(vbNewLine) + "CAB=" + sLinha2 + CStr(vbNewLine)
                sBuffer = sBuffer + "CAB=" + sReplicate + CStr(vbNewLine)
                sBuffer = sBuffer + "CAB=" + sLinha3 + CStr(vbNewLine)

                For iCount2 = 0 To oTable.Rows.Count - 1
                    oMsg.Refresh()
                    ' Widths 13+1+20+11+4+7+11+11 add up to 78, matching the underline, and
                    ' "Totais: " plus 26 spaces fills the same 34 columns as code and description.
                    sBuffer = sBuffer + objSTR.PadR(oTable.Rows(iCount2)("COD_PRODUTO"), 13, " "c) + " " + objSTR.PadR(oTable.Rows(iCount2)("DSC_PRODUTO"), 20, " "c) +
                          objSTR.PadL(oTable.Rows(iCount2)("QTD_PEDIDO"), 11, " "c) + objSTR.Space(4) + objSTR.PadL(objAUX.FormatDec(oTable.Rows(iCount2)("BRUTO"), 2, True), 7, " "c) +
                          objSTR.PadL(objAUX.FormatDec(oTable.Rows(iCount2)("DESCONTO"), 2, True), 11, " "c) + objSTR.PadL(objAUX.FormatDec(oTable.Rows(iCount2)("LIQUIDO"), 2, True), 11, " "c) +
                          CStr(vbNewLine)
                    With oTable.Rows(iCount2)

                        ' dAux1 sums quantity, dAux2 net, dAux3 gross and dAux4 discount; the
                        ' totals line prints them as quantity, gross, discount, net.
                        dAux1 += .Item("QTD_PEDIDO")
                        dAux2 += .Item("LIQUIDO")
                        dAux3 += .Item("BRUTO")
                        dAux4 += .Item("DESCONTO")

                    End With
                Next iCount2
                sBuffer = sBuffer + "Totais: " + objSTR.Space(26) + objSTR.PadL(objAUX.FormatDec(dAux1, 2, True), 11, " "c) + objSTR.Space(4) + _
                                objSTR.PadL(objAUX.FormatDec(dAux3, 2, True), 7, " "c) + objSTR.PadL(objAUX.FormatDec(dAux4, 2, True), 11, " "c) + _
                                objSTR.PadL(objAUX.FormatDec(dAux2, 2, True), 11, " "c) + CStr(vbNewLine)

                ' The whole buffer goes out in one write, and the stream is flushed and closed
                ' before EnvImp is handed sFile.
                osFile.AddText(fs, sBuffer)
                fs.Flush()
                fs.Close()
                fs.Dispose()

                SReport.EnvImp("Relatório Gerado", ttRelatorio(iCount).sCodigo, sFile, oTela, sCodLoja)

            End If

        Catch ex As Exception
            ' On any error the stream is released, nothing is sent to EnvImp, and the message
            ' names PRA104.
            If fs IsNot Nothing Then
                fs.Dispose()
            End If
            MessageBox.Show(ex.Message, "Erro " & "Pra104", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Module
