' Both shared functions build a plain-text table-check slip from an order record, the product grid
' and the attendant's data row, and return it as one string. The slip is a centred heading, an
' item table, a block of totals and a footer with the attendant, a per-person share and the date.
' Column widths come from iCol through iCol2 = 40 - iCol, so the table lines come out iCol
' characters wide. AlimentaArquivoTicketR40 also takes per-row deductions from grid cells 21 and
' 22, leaves rows whose cell 7 is "T" out of the subtotal, and writes zeros into empty cells of
' the caller's grid. Both depend only on the shared helpers objSTR, objAUX and _oData and keep no
' state between calls.
Imports System.Text

Partial Public Class FuncoesClass

    ''' <summary>
    ''' Builds the slip without per-row deductions: each counted row shows its unit price from cell
    ''' 12 and its row total from cell 30. A dTotal left at its default of -1 makes the Total line
    ''' fall back to the order's dVLR_ORCAMENTO. bTecnico switches the description column from cell
    ''' 3 to cell 110.
    ''' </summary>
    Public Shared Function AlimentaArquivoTicketR30(ByVal strOrcamento As Almevik.ClassEstrutura.TB_ORCAMENTOS, ByVal ProdutoDataGridView As DataGridView, _
                                                        ByVal drVendedor As DataRow, iCol As Integer, ByVal sComanda As String, _
                                                        Optional dTotal As Decimal = -1, Optional dLiquido As Decimal = -1, Optional bTecnico As Boolean = False) As String
        ' sRet is set only at the end of the Try block; any failure before that leaves through the
        ' Catch's Throw, so the Return never runs without it.
        Dim sRet As String

        Dim buffer As New StringBuilder
        Dim iCol2 As Integer

        Try
            Dim dVlrTotal As Decimal
            Dim dValUnit As Decimal
            Dim iPessoas As Integer

            ' With iCol 30, iCol2 is 10 and the centred heading lines use 29 columns.
            iCol2 = 40 - iCol
            ' Centring an empty string gives a line of iCol spaces, which opens the slip.
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, " "))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC("CONFERÊNCIA DE MESA", (39 - iCol2)))
            buffer.AppendLine()
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC("AGUARDE A IMPRESSÃO DO CUPOM FISCAL", (39 - iCol2)))

            buffer.AppendLine()
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC("(CARTAO \ MESA " & sComanda & ")", (39 - iCol2)))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            ' Heading widths are 6 + (20 - iCol2) + 7 + 7, so with iCol 40 that is 6 + 20 + 7 + 7
            ' = 40 characters.
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Qtde", 6, " ") & _
                              Auxiliares.Publicas.objSTR.PadR("Descricao", (20 - iCol2), " ") & _
                              Auxiliares.Publicas.objSTR.PadR("Unit.", 7, " ") & _
                              Auxiliares.Publicas.objSTR.PadR("Total", 7, " "))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            dVlrTotal = 0.0
            ' Every grid row is visited, but only rows that pass both quantity checks are printed
            ' or summed.
            For Each oRow As DataGridViewRow In ProdutoDataGridView.Rows
                ' An empty quantity cell in column 14, as on a blank grid row, is skipped before
                ' the numeric test, which could not compare it.
                If Convert.ToString(oRow.Cells.Item(14).Value) <> String.Empty Then
                    ' Only positive quantities are listed here; zero and negative quantities are
                    ' left off the slip and out of the subtotal.
                    If oRow.Cells.Item(14).Value > 0 Then
                        If bTecnico Then
                            ' Row widths are 6 + (18 - iCol2) + 8 + 8, which equals iCol; the unit
                            ' and total are right-aligned in 8 columns each.
                            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells.Item(14).Value,
                                                                                                      Almevik.ProPublicas.iCasasQtd, True), 6, " ") & _
                                              Auxiliares.Publicas.objSTR.PadR(oRow.Cells(110).Value, (18 - iCol2), " ") & _
                                              Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells.Item(12).Value,
                                                                                                       Almevik.ProPublicas.iCasasVlr, True), 8, " ") & _
                                              Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells.Item(30).Value,
                                                                                                       Almevik.ProPublicas.iCasasVlr, True), 8, " "))
                        Else
                            ' Same layout as the branch above, with the description taken from
                            ' cell 3.
                            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells.Item(14).Value,
                                                                                                      Almevik.ProPublicas.iCasasQtd, True), 6, " ") &
                                              Auxiliares.Publicas.objSTR.PadR(oRow.Cells(3).Value, (18 - iCol2), " ") &
                                              Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells.Item(12).Value,
                                                                                                       Almevik.ProPublicas.iCasasVlr, True), 8, " ") &
                                              Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells.Item(30).Value,
                                                                                                       Almevik.ProPublicas.iCasasVlr, True), 8, " "))
                        End If
                        ' The subtotal sums cell 30 of the printed rows only, not the order
                        ' record's own value.
                        dVlrTotal = dVlrTotal + oRow.Cells(30).Value
                    End If
                End If
            Next

            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            ' Each total line is the label dotted out to 25 - iCol2, then "$", then the value
            ' right-aligned in 14, so with iCol 40 it is 25 + 1 + 14 = 40 characters.
            If dVlrTotal > 0 Then 'SUBTOTAL
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("SubTotal", (25 - iCol2), ".") & "$" & _
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
            End If

            ' The surcharge and freight lines appear only when their order values are above zero.
            If strOrcamento.dVLR_SERVICO > 0 Then 'ACRESCIMO
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Acrescimo", (25 - iCol2), ".") & "$" & _
                          Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(strOrcamento.dVLR_SERVICO, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
            End If

            If strOrcamento.dVLR_FRETE > 0 Then 'FRETE
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Frete", (25 - iCol2), ".") & "$" & _
                          Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(strOrcamento.dVLR_FRETE, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
            End If

            ' A stored head count of zero is treated as one so the per-person division below
            ' cannot divide by zero; the "Pessoas:" line still prints the stored value.
            If strOrcamento.iQTD_PESSOAS = 0 Then
                iPessoas = 1
            Else
                iPessoas = strOrcamento.iQTD_PESSOAS
            End If

            ' A passed total above zero wins over dVLR_ORCAMENTO; for example dTotal 90 with 3
            ' people gives a per-person share of 30.
            If dTotal > 0 Then 'TOTAL
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Total", (25 - iCol2), ".") & "$" & _
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(dTotal, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
                dValUnit = dTotal / iPessoas
            Else
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Total", (25 - iCol2), ".") & "$" & _
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(strOrcamento.dVLR_ORCAMENTO, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
                dValUnit = strOrcamento.dVLR_ORCAMENTO / iPessoas
            End If

            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            ' The attendant line is padded to a fixed 39 characters whatever iCol is.
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Atendente: " & drVendedor("COD_USUARIO_SISTEMA").ToString & "-" & drVendedor("DSC_USUARIO_SISTEMA").ToString, 39, " "))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Pessoas: " & strOrcamento.iQTD_PESSOAS, 11, " ") & Space(3) & _
                  "Total Por Pessoa: " & Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(dValUnit, Almevik.ProPublicas.iCasasVlr, True), 10, " "))
            ' The order date string is formatted by _oData.SToC and appended after "Data:".
            buffer.AppendLine("Data:" & _oData.SToC(strOrcamento.sDTA_ORCAMENTO))
            sRet = buffer.ToString
        Catch ex As Exception
            Throw New Exception("AlimentaArquivoTicketR40 - " & vbNewLine & ex.Message)
        End Try
        Return sRet
    End Function


    ''' <summary>
    ''' Same inputs and layout as the R30 builder, but each row's unit price is reduced by its share
    ''' of cell 22, the differences between cells 21 and 22 are taken off the subtotal, and rows
    ''' marked "T" in cell 7 are printed without being summed.
    ''' </summary>
    Public Shared Function AlimentaArquivoTicketR40(ByVal strOrcamento As Almevik.ClassEstrutura.TB_ORCAMENTOS, ByVal ProdutoDataGridView As DataGridView, _
                            ByVal drVendedor As DataRow, iCol As Integer, ByVal sComanda As String, _
                            Optional dTotal As Decimal = -1, Optional dLiquido As Decimal = -1, Optional btecnico As Boolean = False) As String
        Dim sRet As String

        Dim buffer As New StringBuilder

        Try

            Dim dValDesc As Decimal
            Dim dValUnit As Decimal
            Dim dVlrUniFin As Decimal
            Dim dVlrTotal As Decimal
            Dim iCol2 As Integer
            Dim iPessoas As Integer

            ' Gives the same iCol2 = 40 - iCol offset that every width below is built from.
            iCol2 = 40
            iCol2 = iCol2 - iCol

            ' The head count is fixed up before the layout starts; zero becomes one for the
            ' per-person division.
            If strOrcamento.iQTD_PESSOAS = 0 Then
                iPessoas = 1
            Else
                iPessoas = strOrcamento.iQTD_PESSOAS
            End If

            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, " "))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC("CONFERÊNCIA DE MESA", (39 - iCol2)))
            buffer.AppendLine()
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC("AGUARDE A IMPRESSÃO DO CUPOM FISCAL", (39 - iCol2)))

            buffer.AppendLine()
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC("(CARTAO \ MESA " & sComanda & ")", (39 - iCol2)))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            ' Heading widths are 6 + (18 - iCol2) + 8 + 8 = iCol, the same columns the item rows
            ' use.
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Qtde", 6, " ") & _
                             Auxiliares.Publicas.objSTR.PadR("Descricao", (18 - iCol2), " ") & _
                             Auxiliares.Publicas.objSTR.PadR("Unit.", 8, " ") & _
                             Auxiliares.Publicas.objSTR.PadR("Total", 8, " "))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            dVlrTotal = 0.0
            For Each oRow As DataGridViewRow In ProdutoDataGridView.Rows
                If Convert.ToString(oRow.Cells.Item(14).Value) <> String.Empty Then
                    ' Any non-zero quantity is listed, negative ones included, and the check also
                    ' keeps the division by cell 14 below from dividing by zero.
                    If oRow.Cells.Item(14).Value <> 0 Then
                        ' Empty or DBNull values in cells 21 and 22 are overwritten with zero in
                        ' the caller's grid, so the arithmetic below works on numbers; the grid
                        ' keeps these zeros after the call.
                        If oRow.Cells(21).Value Is DBNull.Value OrElse oRow.Cells(21).Value Is Nothing OrElse oRow.Cells(21).Value.ToString = "" Then
                            oRow.Cells(21).Value = Convert.ToDecimal("0,00")
                        End If
                        If oRow.Cells(22).Value Is DBNull.Value OrElse oRow.Cells(22).Value Is Nothing OrElse oRow.Cells(22).Value.ToString = "" Then
                            oRow.Cells(22).Value = Convert.ToDecimal("0,00")
                        End If

                        ' The unit price shown is cell 12 less cell 22 spread over the quantity;
                        ' for example, 10.00 with quantity 2 and cell 22 at 4.00 gives 8.00.
                        dVlrUniFin = oRow.Cells(12).Value - (oRow.Cells(22).Value / oRow.Cells(14).Value)
                        ' dValDesc starts at zero as a VB local and sums cell 21 minus cell 22
                        ' over every listed row, including rows marked "T".
                        dValDesc = dValDesc + (oRow.Cells(21).Value - oRow.Cells(22).Value)
                        ' btecnico picks cell 110 for the description instead of cell 3, as in the
                        ' R30 builder.
                        If btecnico Then
                            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells(14).Value, Almevik.ProPublicas.iCasasQtd, True), 6, " ") &
                                  Auxiliares.Publicas.objSTR.PadR(oRow.Cells(110).Value, (18 - iCol2), " ") &
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(dVlrUniFin, Almevik.ProPublicas.iCasasVlr, True), 8, " ") &
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells(30).Value, Almevik.ProPublicas.iCasasVlr, True), 8, " "))
                        Else
                            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells(14).Value, Almevik.ProPublicas.iCasasQtd, True), 6, " ") &
                                  Auxiliares.Publicas.objSTR.PadR(oRow.Cells(3).Value, (18 - iCol2), " ") &
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(dVlrUniFin, Almevik.ProPublicas.iCasasVlr, True), 8, " ") &
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(oRow.Cells(30).Value, Almevik.ProPublicas.iCasasVlr, True), 8, " "))
                        End If


                        ' A row whose cell 7 is "T" is printed but its cell 30 total is left out
                        ' of dVlrTotal.
                        If oRow.Cells(7).Value <> "T" Then
                            dVlrTotal = dVlrTotal + oRow.Cells(30).Value
                        End If
                    End If
                End If
            Next

            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            ' The subtotal is the summed row totals less dValDesc, printed only when positive;
            ' rows of 50 and 30 with a difference of 5 give 75.
            If dVlrTotal - dValDesc > 0 Then 'SUBTOTAL
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("SubTotal", (25 - iCol2), ".") & "$" &
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(dVlrTotal - dValDesc, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
            End If

            ' Surcharge and freight lines follow the same rule as in the R30 builder: printed only
            ' when above zero.
            If strOrcamento.dVLR_SERVICO > 0 Then 'ACRESCIMO
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Acrescimo", (25 - iCol2), ".") & "$" &
                          Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(strOrcamento.dVLR_SERVICO, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
            End If

            If strOrcamento.dVLR_FRETE > 0 Then 'FRETE
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Frete", (25 - iCol2), ".") & "$" &
                          Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(strOrcamento.dVLR_FRETE, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
            End If

            ' Falls back to dVLR_ORCAMENTO when no positive dTotal was passed; the per-person
            ' share uses the adjusted head count.
            If dTotal > 0 Then 'TOTAL
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Total", (25 - iCol2), ".") & "$" &
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(dTotal, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
                dValUnit = dTotal / iPessoas
            Else
                buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Total", (25 - iCol2), ".") & "$" &
                                  Auxiliares.Publicas.objSTR.PadL(Auxiliares.Publicas.objAUX.FormatDec(strOrcamento.dVLR_ORCAMENTO, Almevik.ProPublicas.iCasasVlr, True), 14, " "))
                dValUnit = strOrcamento.dVLR_ORCAMENTO / iPessoas
            End If

            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadC(String.Empty, iCol, "-"))
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Atendente: " & drVendedor("COD_USUARIO_SISTEMA").ToString & "-" & drVendedor("DSC_USUARIO_SISTEMA").ToString, 39, " "))
            ' Widths here are 11 + 1 + 18 + 10, so the per-person line is 40 characters.
            buffer.AppendLine(Auxiliares.Publicas.objSTR.PadR("Pessoas: " & strOrcamento.iQTD_PESSOAS, 11, " ") & Space(1) & _
"Total Por Pessoa: " & Auxiliares.Publicas.objSTR.PadR(Auxiliares.Publicas.objAUX.FormatDec(dValUnit, Almevik.ProPublicas.iCasasVlr, True), 10, " "))
            buffer.AppendLine("Data:" & _oData.SToC(strOrcamento.sDTA_ORCAMENTO))

            sRet = buffer.ToString

        Catch ex As Exception
            ' Rethrows as a plain Exception with a fixed prefix and the original message only.
            Throw New Exception("AlimentaArquivoTicketR40 - " & vbNewLine & ex.Message)
        End Try
        Return sRet
    End Function

End Class
