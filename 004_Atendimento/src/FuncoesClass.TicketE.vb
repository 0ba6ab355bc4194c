' Builds the full text of a "Cupom Sem Valor Fiscal" receipt for an orcamento as one string, sized
' to a printer line of iCol characters. Company data comes from drEmpresa, item lines and optional
' totals from the caller's product grid, and customer and delivery data from publica.oCliDataRow,
' publica.oDepDataRow and strEntrega. Sections are appended in a fixed order: header, item lines,
' totals, due dates, orcamento and user, customer address, then the promotional messages that
' MsgGeralPromocional loads into the shared _aMsgPromocional. Blank grid cells 21 and 22 are
' written back as zero, so the caller's grid is changed as a side effect.
Imports Conexao.Conexao
Imports Auxiliares
Imports TorneRia
Imports Almevik
Imports Identificacao
Imports PBM_VendaCupom
Imports System.Text
Imports ClassNota
Imports clsTEF
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Math
Imports Quitacao
Imports Entregas
Imports Boleto
Imports clsBarrasQrCode
Imports ZenreRa
Imports ClassSAT.ClassSAT
Imports clsBalanca


Partial Public Class FuncoesClass

    ''' <summary>
    ''' dTotal chooses the totals layout: any value above zero prints the caller's dTotal and
    ''' dLiquido, while the default -1 (or zero) makes the function sum the grid rows itself.
    ''' bTecnico switches the item description source, and dTroco is printed only for store "0021".
    ''' </summary>
    Public Shared Function AlimentaArquivoTicketE(ByVal strOrcamento As ClassEstrutura.TB_ORCAMENTOS,
                                                  ByVal strEntrega As ClassEstrutura.TB_ENTREGAS,
                                                  ByVal ProdutoDataGridView As DataGridView,
                                                  ByVal bEndDep As Boolean,
                                                  ByVal drVendedor As DataRow,
                                                  ByVal iCol As Integer,
                                                  Optional dTotal As Decimal = -1, Optional dLiquido As Decimal = -1,
                                                  Optional bTecnico As Boolean = False, Optional dTroco As Decimal = 0) As String
        Dim sRet As String
        Dim sBuffer As New System.Text.StringBuilder()
        Dim dVlrTotDesc As Decimal = 0, dVlrTotal As Decimal = 0
        Dim dDesconto As Decimal = 0
        Dim dVlrLiqMerc As Decimal = 0
        Dim dVlrUnitario As Decimal = 0
        Dim dTotalAcr As Decimal = 0
        Dim iResto As Integer = 0, iFatia As Integer = 0, iQtdeLinha As Integer = 0
        Dim sEndCli As New String("".ToCharArray), sBairroCli As New String("".ToCharArray)
        Dim sComplCli As New String("".ToCharArray), sContato As New String("".ToCharArray)

        Try
            ' Widths are laid out for a 40-column line and reduced by iQtdeLinha = 40 - iCol, so
            ' iCol = 40 gives 0 and iCol = 30 gives 10.
            iQtdeLinha = 40

            iQtdeLinha = iQtdeLinha - iCol

            ' Covers both the -1 default and an explicit zero; it also controls the per-row sums
            ' in the item loop below.
            Dim bSemTotal As Boolean = dTotal <= 0
            dVlrTotDesc = 0
            dVlrTotal = 0

            sBuffer.AppendLine(objSTR.PadC("", iCol, " "))
            sBuffer.AppendLine(objSTR.PadC("", iCol, "-"))

            ' Name width 31 - iQtdeLinha plus a space and the 8-character time always fill iCol:
            ' for iCol = 30 that is 21 + 1 + 8 = 30.
            sBuffer.AppendLine(objSTR.PadR(drEmpresa("DSC_FANTASIA").ToString, 31 - iQtdeLinha, " ") + " " +
                               objSTR.PadL(_oData.DToHS(Date.Now), 8, " "))

            sBuffer.AppendLine(objSTR.PadR(drEmpresa("DSC_ENDERECO").ToString, 29 - iQtdeLinha, " ") + " " +
                               objSTR.PadL(_oData.DToC(drEmpresa("DTA_FATURAMENTO")), 10, " "))

            ' Store "0021" gets an empty line instead of the banner, so the header keeps the same
            ' line count; otherwise 4 + (32 - iQtdeLinha) + 4 = iCol.
            sBuffer.AppendLine(If(ProPublicas.sCodLoja = "0021", "", objSTR.PadR("", 4, "*") +
                                                                                objSTR.PadC("Cupom Sem Valor Fiscal", 32 - iQtdeLinha, " ") +
                                                                                objSTR.PadL("", 4, "*")))
            sBuffer.AppendLine(objSTR.PadC("", iCol, "-"))
            sBuffer.AppendLine(objSTR.PadR("Codigo", 14, " ") + objSTR.PadR("Descricao", 26 - iQtdeLinha, " "))
            ' The 30-column header adds up to 9 + 8 + 8 + 5 = 30; the other layout adds up to 11 +
            ' 1 + (10 - iQtdeLinha) + 1 + 9 + 1 + 7 = 40 - iQtdeLinha.
            If iCol = 30 Then
                sBuffer.AppendLine(objSTR.PadL("Unitario", 9, " ") + objSTR.PadL("Qtde", 8, " ") +
                                   objSTR.PadL("Desconto", 8, " ") + objSTR.PadL("Valor", 5, " "))
            Else
                sBuffer.AppendLine(objSTR.PadL("Unitario", 11, " ") + " " + objSTR.PadL("Qtde", 10 - iQtdeLinha, " ") + " " +
                                   objSTR.PadL("Desconto", 9, " ") + " " + objSTR.PadL("Valor", 7, " "))
            End If
            sBuffer.AppendLine(objSTR.PadC("", iCol, "-"))
            dVlrLiqMerc = 0

            Dim oRow As DataGridViewRow
            For nLin As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                oRow = ProdutoDataGridView.Rows.Item(nLin)
                ' Rows whose cell 14, the value printed under Qtde, is empty or zero are skipped
                ' entirely and add nothing to any total.
                If Convert.ToString(oRow.Cells(14).Value) <> String.Empty AndAlso oRow.Cells(14).Value <> 0 Then

                    If bTecnico Then

                        Dim iPont As Integer = 0
                        ' The description is split into lines of 26 - iQtdeLinha characters, and
                        ' each continuation line is indented 14 spaces so it sits under the
                        ' Descricao column.
                        iFatia = 26 - iQtdeLinha
                        ' Cell 110 is used first, with cell 3 as the fallback when it is empty; in
                        ' VB a Nothing value also compares equal to String.Empty here.
                        sBairroCli = oRow.Cells(110).Value
                        If sBairroCli = String.Empty AndAlso oRow.Cells(3).Value <> String.Empty Then
                            sBairroCli = oRow.Cells(3).Value
                        End If
                        If sBairroCli.Length > iFatia Then
                            Dim sTexto As String = sBairroCli
                            ' Example with a width of 26 and a 60-character text: iResto = 8 and
                            ' iPont = (60 - 8) / 26 = 2, giving chunks 0-25 and 26-51, then an
                            ' 8-character tail padded to 26. Text that already fits is printed
                            ' unpadded.
                            iResto = sTexto.Length Mod iFatia
                            iPont = ((sTexto.Length - iResto) / iFatia)

                            sBairroCli = String.Empty
                            For ix = 0 To iPont - 1
                                sBairroCli = sBairroCli + sTexto.Substring(ix * iFatia, iFatia)
                                If ix < iPont - 1 Then
                                    sBairroCli = sBairroCli + vbCrLf + Space(14)
                                End If
                            Next
                            ' The tail chunk goes on its own indented line; when the length is an
                            ' exact multiple of the width, no extra line is added.
                            If iResto > 0 Then
                                sBairroCli = sBairroCli + vbCrLf + Space(14) +
                                              objSTR.PadR(sTexto.Substring(iPont * iFatia, iResto), iFatia, " ")
                            End If
                        End If
                        sBuffer.AppendLine(objSTR.PadR(oRow.Cells(2).Value, 14, " ") + sBairroCli)


                    Else
                        sBuffer.AppendLine(objSTR.PadR(oRow.Cells(2).Value, 14, " ") +
                                           objSTR.PadR(oRow.Cells(3).Value, 26 - iQtdeLinha, " "))
                    End If
                    ' Blank discount-related cells are replaced in the grid itself with zero, so
                    ' the formatting of cell 22 below never receives DBNull or Nothing.
                    If oRow.Cells(21).Value Is DBNull.Value OrElse oRow.Cells(21).Value Is Nothing OrElse oRow.Cells(21).Value.ToString = "" Then oRow.Cells(21).Value = Convert.ToDecimal("0,00")
                    If oRow.Cells(22).Value Is DBNull.Value OrElse oRow.Cells(22).Value Is Nothing OrElse oRow.Cells(22).Value.ToString = "" Then oRow.Cells(22).Value = Convert.ToDecimal("0,00")
                    dVlrUnitario = oRow.Cells(12).Value

                    ' Only rows whose cell 7 is not "T" are summed, and only when the caller gave
                    ' no total. dVlrTotDesc collects unit price times quantity rounded to 2
                    ' places, and dVlrTotal collects the row value from cell 30.
                    If bSemTotal AndAlso oRow.Cells(7).Value <> "T" Then
                        dVlrTotDesc += objAUX.FormatDec(dVlrUnitario * Convert.ToDecimal(oRow.Cells(14).Value), 2, True)
                        dVlrTotal += objAUX.FormatDec(oRow.Cells(30).Value, 2, True)
                    End If

                    ' The 30-column row adds up to 8 + 1 + 7 + 1 + 7 + 1 + 5 = 30, matching the
                    ' header above it. Values longer than their field are not shortened by this
                    ' code.
                    If iCol = 30 Then
                        sBuffer.AppendLine(objSTR.PadL(objAUX.FormatDec(dVlrUnitario, ProPublicas.iCasasVlr, True), 8, " ") +
                                           Space(1) + objSTR.PadL(objAUX.FormatDec(oRow.Cells(14).Value, ProPublicas.iCasasQtd, True), 7, " ") +
                                           Space(1) + objSTR.PadL(objAUX.FormatDec(oRow.Cells(22).Value, 2, True), 7, " ") +
                                           Space(1) + objSTR.PadL(objAUX.FormatDec(oRow.Cells(30).Value, ProPublicas.iCasasVlr, True), 5, " "))
                    Else
                        sBuffer.AppendLine(objSTR.PadL(objAUX.FormatDec(dVlrUnitario, ProPublicas.iCasasVlr, True), 11, " ") +
                                           Space(1) + objSTR.PadL(objAUX.FormatDec(oRow.Cells(14).Value, ProPublicas.iCasasQtd, True), 10 - iQtdeLinha, " ") +
                                           Space(1) + objSTR.PadL(objAUX.FormatDec(oRow.Cells(22).Value, 2, True), 9, " ") +
                                           Space(1) + objSTR.PadL(objAUX.FormatDec(oRow.Cells(30).Value, ProPublicas.iCasasVlr, True), 7, " "))
                    End If
                    ' Rows marked "T" are kept out of the merchandise sum. Their value is
                    ' accumulated with its sign reversed in dTotalAcr and used later as an
                    ' adjustment to the discount and the amount due.
                    If oRow.Cells(7).Value <> "T" Then
                        dVlrLiqMerc += oRow.Cells(30).Value
                    Else
                        dTotalAcr += oRow.Cells(30).Value * -1
                    End If
                End If
            Next

            sBuffer.AppendLine(objSTR.PadC("", iCol, "-"))
            ' This forces dTotalAcr positive, so a "T" row of 5 or of -5 both end as 5.
            If dTotalAcr < 0 Then
                dTotalAcr = dTotalAcr * -1
            End If

            ' Caller-supplied totals. The discount is dTotal - dLiquido plus the "T" amount: for
            ' example 100 - 90 + 5 = 15. The printed Total is dLiquido as given and is not
            ' recomputed from the items.
            If dTotal > 0 Then
                dDesconto = dTotal - dLiquido
                If dTotalAcr > 0 Then
                    dDesconto = dDesconto + dTotalAcr
                End If
                ' Each totals line is a dotted label of 25 - iQtdeLinha, a "$" and a 14-character
                ' value, which is again iCol wide.
                sBuffer.AppendLine(objSTR.PadR("SubTotal", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(dTotal, ProPublicas.iCasasVlr, True), 14, " "))
                If dDesconto > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Desconto", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(dDesconto, ProPublicas.iCasasVlr, True), 14, " "))
                End If
                If strOrcamento.dVLR_SERVICO > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Acrescimo", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(strOrcamento.dVLR_SERVICO, ProPublicas.iCasasVlr, True), 14, " "))
                End If

                If strOrcamento.dVLR_FRETE > 0 Then
                    ' The freight code line is printed only when a code is set, and only when
                    ' there is a freight value at all.
                    If strOrcamento.sCOD_TIPO_FRETE IsNot Nothing AndAlso strOrcamento.sCOD_TIPO_FRETE <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR("Codigo Frete", 25 - iQtdeLinha, ".") + " " + objSTR.PadL(strOrcamento.sCOD_TIPO_FRETE + "-" + strOrcamento.sDSC_TIPO_FRETE, 14, " "))
                    End If
                    sBuffer.AppendLine(objSTR.PadR("Frete", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(strOrcamento.dVLR_FRETE, ProPublicas.iCasasVlr, True), 14, " "))
                End If
                sBuffer.AppendLine(objSTR.PadR("Total", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(dLiquido, ProPublicas.iCasasVlr, True), 14, " "))

                ' Change is printed only for store "0021", the same store that gets no banner in
                ' the header.
                If dTroco > 0 AndAlso ProPublicas.sCodLoja = "0021" Then
                    sBuffer.AppendLine(objSTR.PadR("Troco", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(dTroco, ProPublicas.iCasasVlr, True), 14, " "))
                End If
            ElseIf bSemTotal Then
                ' In the grid-summing mode, Total da Compra is the gross sum of unit price times
                ' quantity over the non-"T" rows.
                sBuffer.AppendLine(objSTR.PadR("Total da Compra", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(dVlrTotDesc, 2, True), 14, " "))
                ' The discount is the gross sum minus the net row sum less the "T" amount: for
                ' example 120 - (100 - 5) = 25. It is printed only when that result is positive.
                If (dVlrTotDesc - (dVlrTotal - dTotalAcr)) > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Desconto", 25 - iQtdeLinha, ".") + "$" +
                                       objSTR.PadL(objAUX.FormatDec(dVlrTotDesc - (dVlrTotal - dTotalAcr), 2, True), 14, " "))
                End If
                ' A Pagar starts from the unrounded row sum, subtracts the "T" amount and adds
                ' service and freight: for example 100 - 5 + 10 + 0 = 105. It is omitted when the
                ' result is zero or negative.
                If dTotalAcr > 0 Then
                    dVlrLiqMerc -= dTotalAcr
                End If
                If strOrcamento.dVLR_SERVICO > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Acrescimo", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(strOrcamento.dVLR_SERVICO, ProPublicas.iCasasVlr, True), 14, " "))
                    dVlrLiqMerc += strOrcamento.dVLR_SERVICO
                End If
                If strOrcamento.dVLR_FRETE > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Frete", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(strOrcamento.dVLR_FRETE, ProPublicas.iCasasVlr, True), 14, " "))
                    dVlrLiqMerc += strOrcamento.dVLR_FRETE
                End If
                If dVlrLiqMerc > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("A Pagar", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(dVlrLiqMerc, ProPublicas.iCasasVlr, True), 14, " "))
                End If

            Else
                If dVlrLiqMerc - dTotalAcr > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("SubTotal", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(dVlrLiqMerc - dTotalAcr, ProPublicas.iCasasVlr, True), 14, " "))
                End If
                If strOrcamento.dVLR_SERVICO > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Acrescimo", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(strOrcamento.dVLR_SERVICO, ProPublicas.iCasasVlr, True), 14, " "))
                End If
                If strOrcamento.dVLR_FRETE > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Frete", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(strOrcamento.dVLR_FRETE, ProPublicas.iCasasVlr, True), 14, " "))
                End If
                sBuffer.AppendLine(objSTR.PadR("Total da Compra", 25 - iQtdeLinha, ".") + "$" + objSTR.PadL(objAUX.FormatDec(strOrcamento.dVLR_ORCAMENTO, ProPublicas.iCasasVlr, True), 14, " "))
            End If
            ' Both due dates are counted from the orcamento date in sDTA_ORCAMENTO. One blank line
            ' follows them only when at least one of the two is printed.
            If strOrcamento.iNRO_DIAS_ENTREGA > 0 OrElse strOrcamento.iNRO_DIAS_PRAZO > 0 Then
                If strOrcamento.iNRO_DIAS_PRAZO > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Prazo Pagamento", 25 - iQtdeLinha, ".") +
                                       objSTR.PadL((_oData.DToC(_oData.SToD(strOrcamento.sDTA_ORCAMENTO).AddDays(strOrcamento.iNRO_DIAS_PRAZO))), 10, " "))
                End If
                If strOrcamento.iNRO_DIAS_ENTREGA > 0 Then
                    sBuffer.AppendLine(objSTR.PadR("Prazo Entrega", 25 - iQtdeLinha, ".") +
                                       objSTR.PadL((_oData.DToC(_oData.SToD(strOrcamento.sDTA_ORCAMENTO).AddDays(strOrcamento.iNRO_DIAS_ENTREGA))), 10, " "))
                End If
                sBuffer.AppendLine()
            End If
            sBuffer.AppendLine(objSTR.PadC("", iCol, " "))

            ' 7 + 8 + 9 + (16 - iQtdeLinha) characters = iCol, so the user code and name get 6
            ' characters on a 30-column line.
            sBuffer.AppendLine("Orcam.:" + objSTR.PadL(strOrcamento.sNRO_ORCAMENTO, 8, " ") +
                               " Usuario:" + objSTR.PadL(drVendedor("COD_USUARIO_SISTEMA") & " - " & drVendedor("DSC_USUARIO_SISTEMA"), 16 - iQtdeLinha, " "))
            sBuffer.AppendLine(objSTR.PadC("", iCol, "-"))

            ' The whole customer block depends on a selected customer row; without one, the
            ' receipt goes straight to the promotional section.
            If publica.oCliDataRow IsNot Nothing Then
                sBuffer.AppendLine(objSTR.PadR(publica.oCliDataRow("RAZAO_SOCIAL").ToString, iCol, " "))
                If publica.oDepDataRow IsNot Nothing Then
                    sBuffer.AppendLine(objSTR.PadR(publica.oDepDataRow("NOME_CONSUMIDOR").ToString, iCol, " "))
                Else
                    ' A blank line stands in for the missing consumer name, so the lines below
                    ' keep their position.
                    sBuffer.AppendLine(objSTR.PadR("", iCol, " "))
                End If

                ' The delivery record takes priority whenever it carries an orcamento number. A
                ' Nothing value there compares as empty in VB, so the dependent or customer
                ' address is used instead.
                If strEntrega.sNRO_ORCAMENTO <> String.Empty Then
                    If strEntrega.sNRO_TELEFONE IsNot Nothing AndAlso strEntrega.sNRO_TELEFONE.ToString <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR(strEntrega.sNRO_TELEFONE, iCol, " "))
                    End If
                    If strEntrega.sNRO_CELULAR IsNot Nothing AndAlso strEntrega.sNRO_CELULAR.ToString <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR(strEntrega.sNRO_CELULAR.ToString, iCol, " "))
                    End If
                    If strEntrega.sDSC_ENDERECO IsNot Nothing AndAlso strEntrega.sDSC_ENDERECO.ToString <> String.Empty Then
                        sEndCli = strEntrega.sDSC_ENDERECO
                    End If
                    If strEntrega.sNRO_IMOVEL IsNot Nothing AndAlso strEntrega.sNRO_IMOVEL.ToString <> String.Empty Then
                        sContato = strEntrega.sNRO_IMOVEL
                    End If
                    If strEntrega.sDSC_COMPLEMENTO IsNot Nothing AndAlso strEntrega.sDSC_COMPLEMENTO.ToString <> String.Empty Then
                        sComplCli = strEntrega.sDSC_COMPLEMENTO
                    End If
                    ' sEndCli, sContato and sComplCli stay empty when their delivery fields are
                    ' blank, so the line can print with bare " - " and ", " separators.
                    sBuffer.AppendLine(objSTR.PadR(sEndCli + " - " + sContato + ", " + sComplCli, iCol, " "))

                    If strEntrega.sDSC_MUNICIPIO IsNot Nothing AndAlso strEntrega.sDSC_MUNICIPIO.ToString <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR(strEntrega.sDSC_MUNICIPIO, iCol, " "))
                    End If

                    If strEntrega.sDSC_BAIRRO IsNot Nothing AndAlso strEntrega.sDSC_BAIRRO.ToString <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR(strEntrega.sDSC_BAIRRO, iCol, " "))
                    End If

                    If strEntrega.sNRO_CEP IsNot Nothing AndAlso strEntrega.sNRO_CEP.ToString <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR("CEP: " + strEntrega.sNRO_CEP, iCol, " "))
                    End If

                    If strEntrega.sDSC_REFERENCIA IsNot Nothing AndAlso strEntrega.sDSC_REFERENCIA.ToString <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR(strEntrega.sDSC_REFERENCIA, iCol, " "))
                    End If

                    If strEntrega.sDTA_ENTREGA IsNot Nothing AndAlso strEntrega.sDTA_ENTREGA.ToString <> String.Empty Then
                        sBuffer.AppendLine(objSTR.PadR(_oData.SToC(strEntrega.sDTA_ENTREGA), iCol, " "))
                    End If

                ElseIf publica.oDepDataRow IsNot Nothing AndAlso bEndDep = True Then
                    ' The dependent's own address is used only when the caller passes bEndDep as
                    ' True. Phone, street, city and CEP are always printed, and the neighborhood
                    ' only when it is set.
                    With publica.oDepDataRow
                        sBuffer.AppendLine(objSTR.PadR(.Item("NRO_FONE").ToString, iCol, " "))

                        sBuffer.AppendLine(objSTR.PadR(.Item("NOME_LOGRADOURO").ToString + " - " + .Item("NRO_IMOVEL").ToString + ", " +
                                                       .Item("COMPL_LOGR").ToString, iCol, " "))

                        sBuffer.AppendLine(objSTR.PadR(.Item("MUNICIPIO").ToString, iCol, " "))
                        If publica.oDepDataRow("BAIRRO").ToString <> String.Empty Then
                            sBuffer.AppendLine(objSTR.PadR(.Item("BAIRRO").ToString, iCol, " "))
                        End If

                        sBuffer.AppendLine(objSTR.PadR("CEP: " + .Item("NRO_CEP").ToString, iCol, " "))

                    End With
                Else
                    ' Same layout as the dependent branch, but taken from the customer row, with
                    ' the mobile number added when present.
                    With publica.oCliDataRow
                        sBuffer.AppendLine(objSTR.PadR(.Item("NRO_FONE").ToString, iCol, " "))

                        If .Item("NRO_CELULAR").ToString <> String.Empty Then
                            sBuffer.AppendLine(objSTR.PadR(.Item("NRO_CELULAR").ToString, iCol, " "))
                        End If
                        sBuffer.AppendLine(objSTR.PadR(.Item("NOME_LOGRADOURO").ToString + " - " + .Item("NRO_IMOVEL").ToString + ", " +
                                                       .Item("COMPLEMENTO").ToString, iCol, " "))

                        sBuffer.AppendLine(objSTR.PadR(.Item("MUNICIPIO").ToString, iCol, " "))

                        If publica.oCliDataRow("BAIRRO").ToString <> String.Empty Then
                            sBuffer.AppendLine(objSTR.PadR(publica.oCliDataRow("BAIRRO").ToString, iCol, " "))
                        End If

                        sBuffer.AppendLine(objSTR.PadR("CEP: " + .Item("NRO_CEP").ToString, iCol, " "))
                    End With
                End If
            End If


            ' Clearing the shared list before the call means the loop below can only print what
            ' MsgGeralPromocional loads for the key "TKE_" plus the width. If that call leaves the
            ' list as Nothing, the For Each throws and the error is handled by the Catch.
            _aMsgPromocional = Nothing
            MsgGeralPromocional("9", Nothing, Nothing, "N", "TKE_" & iCol.ToString)
            sBuffer.AppendLine(objSTR.PadC("", iCol, "-"))
            For Each MsgPromocional In _aMsgPromocional
                sBuffer.AppendLine(MsgPromocional.sMensagem)
            Next
            sRet = sBuffer.ToString

        Catch excFrete As Exception
            ' Any failure while building the receipt surfaces as a new Exception whose message
            ' starts with the function name and a line break, followed by the original message.
            Throw New Exception("AlimentaArquivoTicketE - " + vbNewLine + excFrete.Message)
        End Try
        ' sRet is assigned only at the end of the Try, and every failure path throws, so the value
        ' returned is always the completed text.
        Return sRet
    End Function

End Class
