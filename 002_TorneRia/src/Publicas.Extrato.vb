' Builds two fixed-width plain-text reports for the client held in publica.oCliDataRow and writes
' them to a file. Extrato runs a three-part SQL batch, lays out each movement row under a block of
' CAB= header lines, and adds totals taken partly from the rows and partly from a Juros instance.
' Its whole text is built in memory and written to the file only at the end. MaiorCompra asks for
' a date range and a sort order, writes one line per dependent as it reads them, and then passes
' the finished file to SReport.EnvImp. Both show any exception in a message box.
Imports Conexao
Imports Conexao.ADOSeven.GenericSql
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting.Channels
Imports System.Windows.Forms
Imports System.Drawing
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.SMessages
Imports Almevik

Partial Public Module Publicas

    ''' <summary>
    ''' Returns True only once the file has been written. If the read fails or yields no tables,
    ''' control falls past the End If and the function returns its default, False.
    ''' </summary>
    Private Function Extrato(ByVal fs As FileStream, ByVal sfile As String) As Boolean
        Dim oSql As New GenericCommand
        Dim oDs As New DataSet
        Dim s01 As String = New String(CType(String.Empty, Char()))
        Dim s02 As String = New String(CType(String.Empty, Char()))
        Dim s03 As String = New String(CType(String.Empty, Char()))
        Dim sVenc As String = New String(CType(String.Empty, Char()))
        Dim sCliente As String = New String(CType(String.Empty, Char()))
        Dim sTransportadora As String = New String(CType(String.Empty, Char()))
        Dim dTotVenda, dTotPagos, dTotAber, dJuros, dJurTit, dSaldo, dAPagar, dPag As Decimal
        Dim DtaFinal As Date
        Dim lgIdxRef As Integer
        Dim bTitulo As Boolean
        Dim oJur As New Juros

        Try
            ' sVenc keeps the client's due date as text, or stays empty when the column is null.
            ' It is then passed to every Juros call in the totals block.
            If Not publica.oCliDataRow("DTA_VENCIMENTO") Is DBNull.Value Then
                sVenc = oData.DToCT(CDate(publica.oCliDataRow("DTA_VENCIMENTO")))
            Else
                sVenc = String.Empty
            End If

            ' Lines prefixed with CAB= form the header block. Body lines below carry no prefix.
            ' The column captions on the last header line match the field widths used in the row
            ' loop.
            s01 = "CAB=Sistema Kuiper " & vbNewLine
            s01 += "CAB=" & Space(45) & "EXTRATO" & Space(29) & s03 & vbNewLine
            s01 += "CAB=" & objSTR.PadL("_", 100, "_"c) & vbNewLine
            s01 += "CAB=Cliente: " & objSTR.PadR(CStr(publica.oCliDataRow("NOME_FANTASIA")), 48, " "c) & "Telefone: (" & publica.oCliDataRow("NRO_DDD") & ")" & publica.oCliDataRow("NRO_FONE") & vbNewLine
            s01 += "CAB=" & objSTR.PadL("_", 100, "_"c) & vbNewLine
            s01 += "CAB=Loja Vda/Tit Cupom   Emissao  Vencto     Qtde    Produto/Operação               Liquido Pagto   Loja" & vbNewLine

            oSql.Connection = GenericCommand.GenericConnection
            sCliente = String.Empty
            sTransportadora = String.Empty

            ' Each period bound is used only when it is set. The upper bound is moved one day past
            ' dateAte before being passed, with the lower bound, to all three parts of the batch.
            If publica.dateDe <> Nothing Then sCliente = oData.DToST(publica.dateDe, False)
            If publica.dateAte <> Nothing Then sTransportadora = oData.DToST(publica.dateAte.AddDays(1), False)

            ' Parts A, B and C are joined into one command text. The loop below relies on their
            ' result sets arriving as tables 0, 1 and 2 in that order.
            oSql.CommandText = ComandoTxt.Extrato("A", sCliente, sTransportadora) & vbNewLine
            oSql.CommandText += ComandoTxt.Extrato("B", sCliente, sTransportadora) & vbNewLine
            oSql.CommandText += ComandoTxt.Extrato("C", sCliente, sTransportadora)

            With oSql.Parameters
                .Clear()
                ' The client code and the two title statuses, A and Q, are shared as parameters by
                ' all three parts.
                .AddWithValue("@CODCLIENTE", publica.oCliDataRow("COD_CLIENTE"))
                .AddWithValue("@STATUS1", "A")
                .AddWithValue("@STATUS3", "Q")
            End With

            If oAdoSeven.GenericReadSql(oDs, oSql, "TITULO", Nothing, True) Then
                If oDs.Tables.Count > 0 Then
                    For lgIdx As Integer = 0 To oDs.Tables.Count - 1
                        With oDs.Tables(lgIdx)
                            s02 = String.Empty
                            ' The third table carries only a balance total. Its first row is read
                            ' and the loop ends, so no detail lines are printed for it.
                            If lgIdx = 2 Then
                                dSaldo = CDec(oDs.Tables(2).Rows(0)("VALOR_TOTAL"))
                                Exit For
                            End If

                            For slinha As Integer = 0 To .Rows.Count - 1
                                ' Title sub-headers are printed only for tables that have a
                                ' nro_titulo column in a position past the first.
                                If .Columns.IndexOf("nro_titulo") > 0 Then
                                    bTitulo = False
                                    ' A title line is triggered when this row's title number
                                    ' differs from the last one printed in s02. For example, rows
                                    ' with titles 10, 10, 12 produce a header before row 0 and
                                    ' before row 2. s02 is reset for each table, so every table
                                    ' starts with a header.
                                    If slinha < .Rows.Count - 1 AndAlso s02 <> CStr(.Rows(slinha)("NRO_TITULO").ToString) Then
                                        bTitulo = True
                                        lgIdxRef = slinha
                                    ElseIf slinha = .Rows.Count - 1 AndAlso s02 <> CStr(.Rows(slinha)("NRO_TITULO").ToString) Then
                                        bTitulo = True
                                        lgIdxRef = slinha
                                    End If

                                    If bTitulo Then
                                        s01 += Space(5)
                                        s01 += objSTR.PadR(.Rows(lgIdxRef)("NRO_TITULO").ToString, 10, " "c) & Space(32)
                                        ' Status Q titles add to dTotVenda, which is printed as
                                        ' TÍTULOS PAGOS. Status A titles add to dTotPagos. In both
                                        ' cases the payment value is preferred and the total value
                                        ' is used only when no payment exists. A row with neither
                                        ' value adds nothing and leaves the value column empty.
                                        If .Rows(lgIdxRef)("STATUS_TITULO") = "Q" Then
                                            s01 += objSTR.PadL("TITULO", 30, " "c) & " "
                                            If .Rows(lgIdxRef)("VALOR_PAGAMENTO") > 0 Then
                                                s01 += objSTR.PadL(objAUX.FormatDec(CStr(.Rows(lgIdxRef)("VALOR_PAGAMENTO")), ProPublicas.iCasasVlr, True), 8, " "c) & " "
                                                dTotVenda += .Rows(lgIdxRef)("VALOR_PAGAMENTO")
                                            ElseIf .Rows(lgIdxRef)("VALOR_TOTAL") > 0 Then
                                                s01 += objSTR.PadL(objAUX.FormatDec(CStr(.Rows(lgIdxRef)("VALOR_TOTAL")), ProPublicas.iCasasVlr, True), 8, " "c) & " "
                                                dTotVenda += .Rows(lgIdxRef)("VALOR_TOTAL")
                                            End If
                                            s01 += oData.DToC(CDate((.Rows(lgIdxRef)("DTA_TITULO_financeiro"))), True) & " "
                                            s01 += objSTR.PadR(.Rows(lgIdxRef)("COD_LOJA_GERACAO").ToString, 4, " "c)
                                            ' Interest and surcharge are summed only for Q titles
                                            ' and are printed together on the JUROS / ACRESCIMO
                                            ' line.
                                            dJuros += .Rows(lgIdxRef)("VALOR_JUROS")
                                            dJurTit += .Rows(lgIdxRef)("VALOR_ACRESCIMO")
                                        ElseIf .Rows(lgIdxRef)("STATUS_TITULO") = "A" Then
                                            s01 += objSTR.PadL("TITULO", 30, " "c) & " "
                                            If .Rows(lgIdxRef)("VALOR_PAGAMENTO") > 0 Then
                                                s01 += objSTR.PadL(objAUX.FormatDec(CStr(.Rows(lgIdxRef)("VALOR_PAGAMENTO")), ProPublicas.iCasasVlr, True), 8, " "c) & " "
                                                dTotPagos += .Rows(lgIdxRef)("VALOR_PAGAMENTO")
                                            ElseIf .Rows(lgIdxRef)("VALOR_TOTAL") > 0 Then
                                                s01 += objSTR.PadL(objAUX.FormatDec(CStr(.Rows(lgIdxRef)("VALOR_TOTAL")), ProPublicas.iCasasVlr, True), 8, " "c) & " "
                                                dTotPagos += .Rows(lgIdxRef)("VALOR_TOTAL")
                                            End If
                                            s01 += objSTR.PadR(" ", 13, " "c)
                                        End If
                                        s01 += vbNewLine
                                        ' Remembering the title number stops the same sub-header
                                        ' from being repeated for the following rows of that
                                        ' title.
                                        s02 = CStr(.Rows(lgIdxRef)("NRO_TITULO"))
                                    End If
                                End If

                                s01 += objSTR.PadR(CStr(.Rows(slinha)("COD_LOJA")), 4, " "c) & " "
                                s01 += objSTR.PadR(CStr(.Rows(slinha)("NRO_MOVIMENTACAO")), 7, " "c) & " "
                                ' A COO of zero prints as blanks. Any other value is left-padded
                                ' with zeros to seven digits, so 123 becomes 0000123.
                                If .Rows(slinha)("COO") = 0 Then
                                    s01 += objSTR.PadR("", 7, " "c) & " "
                                Else
                                    s01 += objSTR.PadL(CStr(.Rows(slinha)("COO")), 7, "0"c) & " "
                                End If

                                s01 += objSTR.PadR(oData.DToC(CDate(.Rows(slinha)("DTA_MOVIMENTACAO")), True), 8, " "c) & " "
                                ' The due date falls back in steps. The stored due date is used
                                ' first. If it is missing and DIAS_CARENCIA is above zero, the
                                ' movement date plus that many days is used, so 10/01 with 30 days
                                ' gives 09/02. Otherwise the movement date itself is used.
                                If Not .Rows(slinha)("DTA_VENCIMENTO") Is DBNull.Value Then
                                    s01 += objSTR.PadL(oData.DToC(CDate(.Rows(slinha)("DTA_VENCIMENTO")), True), 8, " "c) & " "
                                ElseIf .Rows(slinha)("DTA_VENCIMENTO") Is DBNull.Value AndAlso .Rows(slinha)("DIAS_CARENCIA") > 0 Then
                                    DtaFinal = CDate(.Rows(slinha)("DTA_MOVIMENTACAO"))
                                    DtaFinal = DtaFinal.AddDays(CDbl(.Rows(slinha)("DIAS_CARENCIA")))
                                    s01 += objSTR.PadR(oData.DToC(DtaFinal, True), 8, " "c) & " "
                                Else
                                    s01 += objSTR.PadR(oData.DToC(CDate(.Rows(slinha)("DTA_MOVIMENTACAO")), True), 8, " "c) & " "
                                End If
                                s01 += objSTR.PadL(objAUX.FormatDec(CStr(.Rows(slinha)("QTD_PEDIDO")), ProPublicas.iCasasQtd, True), 6, " "c) & "   "
                                s01 += objSTR.PadR(CStr(.Rows(slinha)("DSC_PRODUTO")), 30, " "c) & " "
                                dPag = Decimal.Zero
                                ' The net line value is quantity times unit price, minus the three
                                ' per-unit discounts times the quantity, minus the cashier
                                ' discount. For example, price 10, quantity 3, discounts 1, 0.5
                                ' and 0, and cashier discount 0.5 give 30 - 4.5 - 0.5 = 25.
                                dPag = .Rows(slinha)("VLR_DESC_1") + .Rows(slinha)("VLR_DESC_2") + .Rows(slinha)("VLR_DESC_3")
                                dPag = dPag * .Rows(slinha)("QTD_PEDIDO")
                                dPag = (.Rows(slinha)("QTD_PEDIDO") * .Rows(slinha)("VLR_ITEM")) - dPag
                                dPag = dPag - .Rows(slinha)("VLR_DESC_CAIXA")
                                s01 += objSTR.PadL(objAUX.FormatDec(CStr(dPag), ProPublicas.iCasasVlr, True), 8, " "c) & " "
                                ' The payment date and the generating store appear only for tables
                                ' that have these columns and only for status Q rows. Other rows
                                ' get blanks of the same width, so the columns stay aligned.
                                If .Columns.IndexOf("DTA_PAGAMENTO") >= 0 AndAlso .Columns.IndexOf("STATUS_TITULO") >= 0 Then
                                    If .Rows(slinha)("STATUS_TITULO") = "Q" Then
                                        s01 += objSTR.PadR(oData.DToC(CDate(.Rows(slinha)("DTA_PAGAMENTO")), True), 8, " "c) & " "
                                    Else
                                        s01 += objSTR.PadR("", 8, " "c) & " "
                                    End If
                                Else
                                    s01 += objSTR.PadR("", 8, " "c)
                                End If
                                If .Columns.IndexOf("COD_LOJA_GERACAO") >= 0 AndAlso .Columns.IndexOf("STATUS_TITULO") >= 0 Then
                                    If .Rows(slinha)("STATUS_TITULO") = "Q" Then
                                        s01 += objSTR.PadR(CStr(.Rows(slinha)("COD_LOJA_GERACAO")), 4, " "c)
                                    Else
                                        s01 += objSTR.PadR("", 4, " "c)
                                    End If
                                Else
                                    s01 += objSTR.PadR("", 4, " "c)
                                End If
                                ' Every detail row adds its net value here, whatever its status.
                                ' This sum is printed as VENDAS.
                                dTotAber += CDec(dPag)
                                s01 += vbNewLine
                            Next
                        End With
                    Next

                    s01 += vbNewLine
                    s01 += "VENDAS" & objSTR.PadL("-", 79, "-"c) & objSTR.PadL(objAUX.FormatDec(CStr(dTotAber), ProPublicas.iCasasVlr, True), 15, " "c) & vbNewLine
                    s01 += "TÍTULOS PAGOS" & objSTR.PadL("-", 72, "-"c) & objSTR.PadL(objAUX.FormatDec(CStr(dTotVenda), ProPublicas.iCasasVlr, True), 15, " "c) & vbNewLine
                    ' Val reads only a dot as the decimal separator, so commas in the stored rates
                    ' are replaced first. This call's result becomes the TÍTULOS ABERTOS figure.
                    dTotPagos = oJur.TituloTotal(CStr(publica.oCliDataRow("COD_CLIENTE")), sVenc, s03, Val(publica.oCliDataRow("JUROS_DIA").ToString.Replace(",", ".")), Val(publica.oCliDataRow("DIAS_CARENCIA").ToString.Replace(",", ".")), False)
                    s01 += "TÍTULOS ABERTOS" & objSTR.PadL("-", 70, "-"c) & objSTR.PadL(objAUX.FormatDec(CStr(dTotPagos), ProPublicas.iCasasVlr, True), 15, " "c) & vbNewLine
                    s01 += "JUROS / ACRESCIMO" & objSTR.PadL("-", 68, "-"c) & objSTR.PadL(objAUX.FormatDec(CStr(dJuros + dJurTit), ProPublicas.iCasasVlr, True), 15, " "c) & vbNewLine
                    dSaldo = oJur.SaldoTotal(CStr(publica.oCliDataRow("COD_CLIENTE")), sVenc, s03, Val(publica.oCliDataRow("JUROS_DIA").ToString.Replace(",", ".")), Val(publica.oCliDataRow("DIAS_CARENCIA").ToString.Replace(",", ".")))
                    s01 += "SALDO" & objSTR.PadL("-", 80, "-"c) & objSTR.PadL(objAUX.FormatDec(CStr(dSaldo), ProPublicas.iCasasVlr, True), 15, " "c) & vbNewLine
                    dAPagar = oJur.TotalCliente(CStr(publica.oCliDataRow("COD_CLIENTE")), oSql.Connection, sVenc, oData.CToS(s03), Val(publica.oCliDataRow("JUROS_DIA").ToString.Replace(",", ".")), Val(publica.oCliDataRow("DIAS_CARENCIA").ToString.Replace(",", ".")), "", "")
                    ' The A PAGAR figure adds the Juros client total, the balance and the
                    ' open-titles total computed just above.
                    s01 += "A PAGAR" & objSTR.PadL("-", 78, "-"c) & objSTR.PadL(objAUX.FormatDec(CStr(dAPagar + dSaldo + dTotPagos), ProPublicas.iCasasVlr, True), 15, " "c) & vbNewLine

                    ' The file is opened only after the whole text is built, and then it is
                    ' written, flushed and closed in one step.
                    AbreArqRPF(sfile, fs)
                    osFile.AddText(fs, s01)
                    fs.Flush()
                    fs.Close()
                    fs.Dispose()
                    Return True
                End If
            End If
        Catch ex As Exception
            ' Any failure while querying or formatting ends here with False, and nothing after the
            ' failing step is written.
            MessageBox.Show(ex.Message, "Erro Extrato", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a report ranking the dependents of the current client by purchases, then sends it for
    ''' printing through SReport.EnvImp. It writes nothing when the query returns no rows.
    ''' </summary>
    Private Sub MaiorCompra(ByVal fs As FileStream, ByVal sfile As String, ByVal sOrdem As String, ByRef oTela As IWin32Window)
        Dim s01 As String = New String(CType(String.Empty, Char()))
        Dim s02 As String = New String(CType(String.Empty, Char()))
        Dim s03 As String = New String(CType(String.Empty, Char()))
        Dim oDt As New DataTable
        Dim i As DialogResult
        Dim oMsg As New SMessages
        Dim dTota, dTotp As Decimal
        Dim OdtIni As New Formdat001

        Try
            ' Fragments A and B open the quantity and value expressions. The date filters and the
            ' closing condition below are appended to them before both go into command C.
            s02 = ComandoTxt.Maior_Compra("A", "", "", "")
            s03 = ComandoTxt.Maior_Compra("B", "", "", "")

            ' The date dialog is modal, so the filters below use whatever dates were entered when
            ' it closed.
            OdtIni.bRel = True
            OdtIni.ShowDialog()
            ' Bounds are widened to the start and end of the chosen days, and the filters below
            ' use >= and <=, so both end days are fully included.
            If OdtIni.sDtInicio <> "" Then OdtIni.sDtInicio = oData.CToS(OdtIni.sDtInicio) & " 00:00:00"
            If OdtIni.sDtFinal <> "" Then OdtIni.sDtFinal = oData.CToS(OdtIni.sDtFinal) & " 23:59:59"

            ' oSqlCMD is not local, so parameters left from an earlier use are cleared before the
            ' date parameters are added.
            oSqlCMD.Parameters.Clear()
            If OdtIni.sDtInicio <> "" Then
                ' Each filter ends with AND, so the consumer-match condition appended next always
                ' completes the expression.
                s02 &= " (TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= @DTINICIO) AND "
                s03 &= " (TB_VENDAS.DTA_HRA_VENDA >= @DTINICIO) AND "
                oSqlCMD.Parameters.AddWithValue("@DTINICIO", OdtIni.sDtInicio)
            End If
            If OdtIni.sDtFinal <> "" Then
                s02 &= " (TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= @DTFINAL) AND "
                s03 &= " (TB_VENDAS.DTA_HRA_VENDA <= @DTFINAL) AND "
                oSqlCMD.Parameters.AddWithValue("@DTFINAL", OdtIni.sDtFinal)
            End If
            ' These closings name the columns QTD and VLR, which the ORDER BY clause and the
            ' totals loop rely on.
            s02 &= " (CONSU.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR OR  CONSU.COD_CONSUMIDOR_RELAC = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC)), 0) AS QTD, "
            s03 &= " (CONSU.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR OR  CONSU.COD_CONSUMIDOR_RELAC = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC)), 0) AS VLR "
            oSqlCMD.CommandText = ComandoTxt.Maior_Compra("C", s02, s03, CStr(publica.oCliDataRow("COD_CLIENTE")))
            ' The Yes button is labelled Quantidade and sorts by QTD. Any other answer, including
            ' No (Valor), sorts by VLR.
            If oMsg.SvMsgBox("Atenção", "Gerar Maior Compra por:", MessageBoxIcon.Question, DialogResult.Yes.ToString & ";" & DialogResult.No.ToString & ";", "&Quantidade;&Valor;", oTela, i, ContentAlignment.MiddleCenter) = DialogResult.Yes Then
                oSqlCMD.CommandText &= " ORDER BY QTD DESC"
            Else
                oSqlCMD.CommandText &= " ORDER BY VLR DESC"
            End If
            oSqlCMD.Connection = GenericCommand.GenericConnection
            ' The file is created only when the read succeeds and returns at least one row.
            ' Otherwise nothing is written and no report is sent.
            If oAdoSeven.GenericReadSql(oDt, oSqlCMD, "Curva", Nothing, True) And oDt.Rows.Count > 0 Then
                dTota = 0
                dTotp = 0

                osFile.CriarArquivo(sfile, fs, 5000)
                s01 = "CAB=" & publica.oCliDataRow("NOME_FANTASIA").ToString.ToUpper
                osFile.AddText(fs, s01 & vbNewLine)
                s01 = "CAB=RELATÓRIO MAIOR COMPRA                    DATA DA GERAÇÃO: " & oData.DToCT(Date.Now)
                osFile.AddText(fs, s01 & vbNewLine)
                s01 = "CAB=______________________________________________________________________________"
                osFile.AddText(fs, s01 & vbNewLine)
                s01 = "CAB=CÓDIGO DEP.     NOME DO DEPENDENTE                        ITENS          VALOR"
                osFile.AddText(fs, s01 & vbNewLine)

                ' Each row is written as soon as it is formatted, while QTD and VLR are summed for
                ' the final line.
                For sFor As Integer = 0 To oDt.Rows.Count - 1
                    s01 = String.Empty
                    dTota += oDt.Rows(sFor)("QTD")
                    dTotp += oDt.Rows(sFor)("VLR")
                    s01 &= objSTR.PadR(CStr(oDt.Rows(sFor)("COD_DEPENDENTE")), 15, " "c) & " "
                    s01 &= objSTR.PadR(CStr(oDt.Rows(sFor)("NOME_CONSUMIDOR")), 32, " "c) & " "
                    ' Both quantity and value are formatted with three decimals, right-aligned in
                    ' 14-character fields.
                    s01 &= objSTR.PadL(objAUX.FormatDec(CStr(oDt.Rows(sFor)("QTD")), 3, True), 14, " "c) & " "
                    s01 &= objSTR.PadL(objAUX.FormatDec(CStr(oDt.Rows(sFor)("VLR")), 3, True), 14, " "c) & " "
                    osFile.AddText(fs, s01 & vbNewLine)
                Next

                s01 = String.Empty
                ' TOTAL is padded to 49 characters, which equals the code field, the name field
                ' and their two separating spaces (15 + 1 + 32 + 1). This places the totals under
                ' the ITENS and VALOR columns.
                s01 = vbNewLine & objSTR.PadR("TOTAL", 49, " "c) & objSTR.PadL(objAUX.FormatDec(CStr(dTota), 3, True), 14, " "c) & " " & objSTR.PadL(objAUX.FormatDec(CStr(dTotp), 3, True), 14, " "c) & " "
                osFile.AddText(fs, s01)
                fs.Flush()
                fs.Close()
                fs.Dispose()

                ' The report is sent only after the stream has been closed, so the complete file
                ' is passed under the CLI001 code and the current store code.
                SReport.EnvImp("Relatório Gerado", "CLI001", sfile, oTela, ProPublicas.sCodLoja)

            End If
        Catch ex As Exception
            ' On failure an open stream is closed before the message is shown, and no report is
            ' sent.
            If fs IsNot Nothing Then fs.Close()
            MessageBox.Show(ex.Message, "Erro Maior Compra", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Module
