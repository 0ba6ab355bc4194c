' Produces a daily cash-closing report in two steps. DadosCaixa runs one combined query batch into
' a DataSet and then fills computed sales columns in the per-line table. RelDadosCaixa turns that
' same DataSet into fixed-width text wrapped in HTML and writes it to a file. The two methods
' share only the DataSet, so DadosCaixa must run first for the line section of the report to show
' the derived quantities and averages. Tables are addressed by position: 0 holds cash movements, 1
' product lines, 2 to 5 counts to add and subtract, 6 products sold and 7 products cancelled.
Imports System.IO
Imports System.Text
Imports Conexao.GenericCommand
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports System.Data.SqlClient
Imports System.Windows.Forms

Public Class FuncoesFechamentoDiario


    ''' <summary>
    ''' Appends three command texts from CommandFechamentoDiario into one batch, so a single
    ''' GenericReadSql call fills dsReport with every result set in order, and RelDadosCaixa relies
    ''' on that order. Returns False if the read reports failure, and True once the read succeeded
    ''' and produced at least one table. Tables 1 to 5 are then indexed directly, so the batch must
    ''' yield them.
    ''' </summary>
    Public Shared Function DadosCaixa(ByRef oComando As Conexao.GenericCommand, ByRef dsReport As DataSet, sDtInicio As String, sDtFinal As String, bKit As Boolean) As Boolean
        Dim oSQL As New Conexao.ADOSeven.GenericSql
        Dim bRetorno As Boolean
        Dim drRow() As DataRow
        Dim drRowOp() As DataRow
        Try
            bRetorno = False

            ' The first command uses the store code sCodLoja and the kit flag; ProdutoCanc takes
            ' only the dates.
            oComando.CommandText = CommandFechamentoDiario.DadosCaixa(sCodLoja, sDtInicio, sDtFinal, bKit)
            oComando.CommandText &= CommandFechamentoDiario.ProdutosVda(sDtInicio, sDtFinal, bKit)
            oComando.CommandText &= CommandFechamentoDiario.ProdutoCanc(sDtInicio, sDtFinal)


            If oSQL.GenericReadSql(dsReport, oComando, "Dados_Caixa", Nothing, True) Then
                If dsReport.Tables.Count > 0 Then
                    If dsReport.Tables(1).Rows.Count > 0 Then

                        ' For each product line in table 1, QTD_VENDA and QTD_ITENS_VENDA are
                        ' replaced with net counts looked up by COD_LINHA_PRODUTO, and then the
                        ' two averages are derived from them.
                        For n = 0 To dsReport.Tables(1).Rows.Count - 1
                            With dsReport.Tables(1).Rows(n)
                                ' QTD_VENDA is overwritten only when table 2 has rows; otherwise
                                ' the value from the query is kept and table 3 is not consulted.
                                ' The filter quotes the line code into the Select expression, so
                                ' the code is compared as text.
                                If dsReport.Tables(2).Rows.Count > 0 Then
                                    drRow = dsReport.Tables(2).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")
                                    drRowOp = dsReport.Tables(3).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")

                                    If drRow IsNot Nothing AndAlso drRow.Length > 0 Then
                                        .Item("QTD_VENDA") = drRow(0)("QTD_VENDA")
                                    Else
                                        ' A line with no row in table 2 gets 0 before the
                                        ' subtraction, so it ends negative if table 3 has a row
                                        ' for it.
                                        .Item("QTD_VENDA") = 0
                                    End If

                                    ' Only the first matching row of each table is used. Example:
                                    ' 12 in table 2 minus 2 in table 3 gives a QTD_VENDA of 10.
                                    If drRowOp IsNot Nothing AndAlso drRowOp.Length > 0 Then .Item("QTD_VENDA") -= drRowOp(0)("QTD_VENDA")

                                End If

                                ' Item counts are netted the same way, reading QTD_ITENS from
                                ' tables 4 and 5. Example: 30 minus 5 gives 25.
                                If dsReport.Tables(4).Rows.Count > 0 Then
                                    drRow = dsReport.Tables(4).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")
                                    drRowOp = dsReport.Tables(5).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")

                                    If drRow IsNot Nothing AndAlso drRow.Length > 0 Then
                                        .Item("QTD_ITENS_VENDA") = drRow(0)("QTD_ITENS")
                                    Else
                                        .Item("QTD_ITENS_VENDA") = 0
                                    End If

                                    If drRowOp IsNot Nothing AndAlso drRowOp.Length > 0 Then .Item("QTD_ITENS_VENDA") -= drRowOp(0)("QTD_ITENS")
                                End If

                                ' The zero check keeps the division from running when there are no
                                ' net sales. Example: VLR_LIQUIDO 500 over QTD_VENDA 10 gives a
                                ' QTD_MEDIA_VENDA of 50; with the 25 items above, QTD_MEDIA_ITENS
                                ' is 20.
                                If .Item("QTD_VENDA") <> 0 Then
                                    .Item("QTD_MEDIA_VENDA") = .Item("VLR_LIQUIDO") / .Item("QTD_VENDA")
                                Else
                                    .Item("QTD_MEDIA_VENDA") = 0
                                End If

                                If .Item("QTD_ITENS_VENDA") <> 0 Then
                                    .Item("QTD_MEDIA_ITENS") = .Item("VLR_LIQUIDO") / .Item("QTD_ITENS_VENDA")
                                Else
                                    .Item("QTD_MEDIA_ITENS") = 0
                                End If
                            End With
                        Next
                    End If

                    bRetorno = True
                End If
            End If

        Catch ex As Exception
            ' Any failure, including a missing table index, is rethrown with the method name and
            ' the original message on the next line.
            Throw New Exception("Erro DadosCaixa" & vbCrLf & ex.Message)
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Builds the whole report in a StringBuilder as monospaced text inside pre tags, section by
    ''' section, and opens the file at sCaminho only after the text is complete. Each section is
    ''' printed only when its table has rows. Tables 6 and 7 are also checked against Tables.Count
    ''' before they are read. Returns False without writing when dsReport has no tables.
    ''' </summary>
    Public Shared Function RelDadosCaixa(sCaminho As String, dsReport As DataSet, sDtInicio As String, sDtFinal As String) As Boolean
        Dim oFile As StreamWriter = Nothing
        Dim oTxt As New StringBuilder
        Dim sOpera As New String(String.Empty)
        Dim deSubTot As Decimal
        Dim deTot As Decimal
        Dim deTotLiquido As Decimal
        Dim deTotQtdVda As Decimal
        Dim deTotQtdMdVda As Decimal
        Dim deTotQtdPed As Decimal
        Dim deTotQtdMdItens As Decimal
        Dim deTotQtdItens As Decimal
        Dim bRetorno As Boolean
        Try
            bRetorno = False

            If dsReport.Tables.Count > 0 Then

                ' The "saved from url" comment is the Mark of the Web, which makes Internet
                ' Explorer open the local file under Internet zone rules.
                oTxt.AppendLine("<!-- saved from url=(0022)http://internet.e-mail -->")
                oTxt.AppendLine("<HTML>")
                oTxt.AppendLine("<HEAD>")
                oTxt.AppendLine("<TITLE>DADOS CAIXA</TITLE>")
                oTxt.AppendLine("<meta http-equiv=""Content-Type"" content=""text/html;charset=iso-8859-1"">")
                oTxt.AppendLine("</HEAD>")
                oTxt.AppendLine("<pre><font face=Courier New>")

                oTxt.AppendLine(objSTR.PadC("Relatório Dados Caixa - " & drEmpresa("DSC_LOJA"), 80, " "c))
                oTxt.AppendLine(Space(55) & objDATA.SToC(sDtInicio) & " Até " & objDATA.SToC(sDtFinal))

                oTxt.AppendLine(objSTR.PadR("-", 80, "-"c))


                If dsReport.Tables(0).Rows.Count > 0 Then

                    ' Cash movements are grouped by comparing each row's DSC_OPERACAO with the
                    ' previous one, so rows of one operation must arrive consecutively; an
                    ' operation that appears again later starts a new heading and subtotal.
                    For n = 0 To dsReport.Tables(0).Rows.Count - 1
                        With dsReport.Tables(0).Rows(n)
                            ' sOpera starts empty, so the first row opens a heading unless its own
                            ' operation text is also empty.
                            If sOpera <> .Item("DSC_OPERACAO").ToString Then

                                sOpera = .Item("DSC_OPERACAO").ToString

                                ' A subtotal is printed only when it is non-zero, so a group whose
                                ' amounts sum to zero gets no SubTotal line. Example: A 100, A 50,
                                ' B 30 prints SubTotal 150 before the B heading, SubTotal 30 after
                                ' the last row, and Total 180.
                                If deSubTot <> 0 Then

                                    oTxt.AppendLine(objSTR.PadR("SubTotal", 56, " "c) & objSTR.PadL(objAUX.FormatDec(deSubTot, 2, True), 14, " "c))
                                    oTxt.AppendLine("")
                                    deSubTot = 0
                                End If

                                oTxt.AppendLine(objSTR.PadC(sOpera, 80, " "c))
                                oTxt.AppendLine(objSTR.PadR("-", 80, "-"c))
                                ' The widths 5, 1, 49 and 1 add to 56, the same width given to the
                                ' SubTotal and Total labels, so every amount falls in one
                                ' 14-character column.
                                oTxt.AppendLine(objSTR.PadR(.Item("COD_CAIXA"), 5, " "c) & Space(1) & objSTR.PadR(.Item("DSC_MOVCAIXA"), 49, " "c) & Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_CAIXA"), 2, True), 14, " "c))

                                deSubTot += .Item("VLR_CAIXA")

                                deTot += .Item("VLR_CAIXA")
                            Else
                                oTxt.AppendLine(objSTR.PadR(.Item("COD_CAIXA"), 5, " "c) & Space(1) & objSTR.PadR(.Item("DSC_MOVCAIXA"), 49, " "c) & Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_CAIXA"), 2, True), 14, " "c))
                                deSubTot += .Item("VLR_CAIXA")

                                deTot += .Item("VLR_CAIXA")
                            End If

                            ' The last row flushes the pending subtotal, since no later change of
                            ' operation will trigger it.
                            If n = dsReport.Tables(0).Rows.Count - 1 Then
                                If deSubTot <> 0 Then
                                    oTxt.AppendLine(objSTR.PadR("SubTotal", 56, " "c) & objSTR.PadL(objAUX.FormatDec(deSubTot, 2, True), 14, " "c))
                                    oTxt.AppendLine("")
                                    deSubTot = 0
                                End If
                            End If


                        End With
                    Next

                    oTxt.AppendLine(objSTR.PadR("Total", 56, " "c) & objSTR.PadL(objAUX.FormatDec(deTot, 2, True), 14, " "c))
                    oTxt.AppendLine("")
                    oTxt.AppendLine("")
                    oTxt.AppendLine(objSTR.PadR("_", 80, "_"c))
                    oTxt.AppendLine("")
                    oTxt.AppendLine("")

                End If

                ' This section needs DadosCaixa to have filled QTD_VENDA, QTD_ITENS_VENDA and both
                ' averages. The Itens column prints QTD_PEDIDO, while Itens/Venda divides
                ' QTD_ITENS_VENDA by QTD_VENDA and shows 0 when there are no sales.
                If dsReport.Tables(1).Rows.Count > 0 Then
                    oTxt.AppendLine("Linha             Liquido    Vendas      Média      Itens     Média  Itens/Venda")
                    oTxt.AppendLine("                    (A)       (B)        (A/B)       (C)      (A/C)     (C/B)   ")
                    oTxt.AppendLine(objSTR.PadR("-", 80, "-"c))

                    For n = 0 To dsReport.Tables(1).Rows.Count - 1
                        With dsReport.Tables(1).Rows(n)

                            oTxt.AppendLine(objSTR.PadR(.Item("DSC_LINHA_PRODUTO"), 17, " "c) & Space(1) &
                                            objSTR.PadL(objAUX.FormatDec(.Item("VLR_LIQUIDO"), iCasasVlr, True), 10, " "c) & Space(1) &
                                            objSTR.PadL(objAUX.FormatDec(.Item("QTD_VENDA"), iCasasQtd, True), 10, " "c) & Space(1) &
                                            objSTR.PadL(objAUX.FormatDec(.Item("QTD_MEDIA_VENDA"), 2, True), 9, " "c) & Space(1) &
                                            objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO"), iCasasQtd, True), 9, " "c) & Space(1) &
                                            objSTR.PadL(objAUX.FormatDec(.Item("QTD_MEDIA_ITENS"), 2, True), 8, " "c) & Space(1) &
                                            objSTR.PadL(objAUX.FormatDec(If(.Item("QTD_VENDA") <> 0, .Item("QTD_ITENS_VENDA") / .Item("QTD_VENDA"), 0), 2, True), 10, " "c) & Space(1))


                            ' Both Média totals are sums of the per-line averages, not averages
                            ' recomputed from the totals.
                            deTotLiquido += .Item("VLR_LIQUIDO")
                            deTotQtdVda += .Item("QTD_VENDA")
                            deTotQtdMdVda += .Item("QTD_MEDIA_VENDA")
                            deTotQtdPed += .Item("QTD_PEDIDO")
                            deTotQtdMdItens += .Item("QTD_MEDIA_ITENS")
                            deTotQtdItens += .Item("QTD_ITENS_VENDA")
                        End With
                    Next

                    oTxt.AppendLine("")
                    ' Only the last column is recomputed from the summed counts. Example: lines
                    ' with 10 sales and 25 items and with 5 sales and 5 items give 30 / 15 = 2.00.
                    oTxt.AppendLine(objSTR.PadR("Total", 17, " "c) & Space(1) &
                                    objSTR.PadL(objAUX.FormatDec(deTotLiquido, iCasasVlr, True), 10, " "c) & Space(1) &
                                    objSTR.PadL(objAUX.FormatDec(deTotQtdVda, iCasasQtd, True), 10, " "c) & Space(1) &
                                    objSTR.PadL(objAUX.FormatDec(deTotQtdMdVda, 2, True), 9, " "c) & Space(1) &
                                    objSTR.PadL(objAUX.FormatDec(deTotQtdPed, iCasasQtd, True), 9, " "c) & Space(1) &
                                    objSTR.PadL(objAUX.FormatDec(deTotQtdMdItens, 2, True), 8, " "c) & Space(1) &
                                    objSTR.PadL(objAUX.FormatDec(If(deTotQtdVda <> 0, deTotQtdItens / deTotQtdVda, 0D), 2, True), 10, " "c) & Space(1))
                    oTxt.AppendLine("")
                    oTxt.AppendLine("")
                    oTxt.AppendLine(objSTR.PadR("_", 80, "_"c))
                    oTxt.AppendLine("")
                    oTxt.AppendLine("")
                End If

                ' In the products-sold section the widths 14, 1, 28 and 1 add to 44, which matches
                ' "Total" plus 39 spaces, so the quantity, gross and net totals sit under their
                ' columns; the discount column gets 10 blank characters in place of a total.
                If dsReport.Tables.Count > 6 AndAlso dsReport.Tables(6).Rows.Count > 0 Then
                    ' The accumulators still hold the line-section sums, so they are zeroed before
                    ' reuse.
                    deTotLiquido = 0
                    deTotQtdVda = 0
                    deTot = 0

                    oTxt.AppendLine(objSTR.PadC("PRODUTOS VENDIDOS", 80, " "c))
                    oTxt.AppendLine("Codigo         Descrição                         Qtde    Bruto Desconto  Liquido")
                    oTxt.AppendLine(objSTR.PadR("-", 80, "-"c))

                    For n = 0 To dsReport.Tables(6).Rows.Count - 1
                        With dsReport.Tables(6).Rows(n)


                            oTxt.AppendLine(objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " "c) & Space(1) &
                                                   objSTR.PadR(.Item("DSC_PRODUTO").ToString, 28, " "c) & Space(1) &
                                                   objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO").ToString, iCasasQtd, True), 9, " "c) & Space(1) &
                                                   objSTR.PadL(objAUX.FormatDec(.Item("VLR_BRUTO").ToString, iCasasVlr, True), 8, " "c) & Space(1) &
                                                   objSTR.PadL(objAUX.FormatDec(.Item("VLR_DESC_TOTAL").ToString, iCasasVlr, True), 8, " "c) & Space(1) &
                                                   objSTR.PadL(objAUX.FormatDec(.Item("VLR_LIQUIDO").ToString, iCasasVlr, True), 8, " "c))

                            deTotLiquido += .Item("VLR_LIQUIDO")
                            deTotQtdVda += .Item("QTD_PEDIDO")
                            deTot += .Item("VLR_BRUTO")

                        End With
                    Next
                    oTxt.AppendLine("")
                    oTxt.AppendLine("Total" & Space(39) &
                                    objSTR.PadL(objAUX.FormatDec(deTotQtdVda, iCasasQtd, True), 9, " "c) & Space(1) &
                                    objSTR.PadL(objAUX.FormatDec(deTot, iCasasVlr, True), 8, " "c) & Space(10) &
                                    objSTR.PadL(objAUX.FormatDec(deTotLiquido, iCasasVlr, True), 8, " "c))
                    oTxt.AppendLine("")
                    oTxt.AppendLine("")
                    oTxt.AppendLine(objSTR.PadR("_", 80, "_"c))
                    oTxt.AppendLine("")
                    oTxt.AppendLine("")

                End If

                ' Cancelled products are listed one per row with no total line. The value column
                ' is QTD_PEDIDO times VLR_ITEM; for example, 3 at 4.50 gives 13.50. It is followed
                ' by NRO_VENDA, COD_VENDEDOR and COD_CAIXA.
                If dsReport.Tables.Count > 7 AndAlso dsReport.Tables(7).Rows.Count > 0 Then

                    deTotLiquido = 0
                    deTotQtdVda = 0
                    deTot = 0

                    oTxt.AppendLine(objSTR.PadC("PRODUTOS CANCELADOS", 80, " "c))
                    oTxt.AppendLine("Codigo         Descrição                        Qtde   Valor   Venda Vend. Caixa")
                    oTxt.AppendLine(objSTR.PadR("-", 80, "-"c))

                    For n = 0 To dsReport.Tables(7).Rows.Count - 1
                        With dsReport.Tables(7).Rows(n)
                            oTxt.AppendLine(objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " "c) & Space(1) &
                                                   objSTR.PadR(.Item("DSC_PRODUTO").ToString, 29, " "c) & Space(1) &
                                                   objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO").ToString, iCasasQtd, True), 7, " "c) & Space(1) &
                                                   objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO") * .Item("VLR_ITEM"), iCasasVlr, True), 7, " "c) & Space(1) &
                                                   objSTR.PadL(.Item("NRO_VENDA"), 7, " "c) & Space(1) &
                                                   objSTR.PadL(.Item("COD_VENDEDOR").ToString, 5, " "c) & Space(1) &
                                                   objSTR.PadL(.Item("COD_CAIXA").ToString, 5, " "c))

                        End With
                    Next

                    oTxt.AppendLine("")
                End If

                ' The header lines are already in oTxt, so this holds whenever execution gets past
                ' the table-count check, and the file is written.
                If oTxt.ToString <> String.Empty Then


                    oTxt.AppendLine("</font></pre>")
                    oTxt.AppendLine("</HTML>")

                    'grava arquivo
                    oFile = New StreamWriter(New FileStream(sCaminho, FileMode.Create), Encoding.Default)
                    ' FileMode.Create creates the file or truncates it, so a rerun replaces the
                    ' previous report at the same path.
                    oFile.WriteLine(oTxt.ToString)
                    oFile.Close()
                    oFile.Dispose()


                    bRetorno = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro RelDadosCaixa" & vbCrLf & ex.Message)
        Finally
            ' Closes the writer if an exception interrupts the write; on the normal path it is
            ' already closed, and closing it again has no effect.
            If oFile IsNot Nothing Then
                oFile.Close()
                oFile.Dispose()
            End If
        End Try
        Return bRetorno
    End Function
End Class
