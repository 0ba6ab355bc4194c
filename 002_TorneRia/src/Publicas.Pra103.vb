' Builds a text report of one client's sales and their items, writes it to a file and hands that
' file to the report sender. Pra103 binds the client, optional consumer, date and status filters
' to the shared command and reads the sale rows into oTable. It then reads the per-sale totals
' into dtItens, using a second command text with the same parameters. Walking oTable in order, it
' starts a new block whenever NRO_MOVIMENTACAO changes, prints each item line, and closes each
' block with totals looked up in dtItens. The report ends with grand totals built from
' module-level accumulators (dAux1, dAux4, dAux5, dPrazo) that this method resets or consumes.
Imports System.Drawing.Printing
Imports System.IO
Imports Almevik
Imports System.Reflection
Imports Auxiliares
Imports ClassPrint
Imports Conexao
Imports System.Windows.Forms

Partial Public Module Publicas

    ''' <summary>
    ''' oRetorno is stored as the order of report entry iCount. iCount2 is reused as the loop
    ''' counter and dtDiasAtraso is replaced with an empty TimeSpan, so the values callers pass for
    ''' them are not read.
    ''' </summary>
    Private Sub Pra103(oRetorno As String, iCount As Integer, iCount2 As Integer, dtDiasAtraso As TimeSpan, vendaDataGridView As DataGridView, fs As FileStream, ByRef oTela As IWin32Window)

        Dim msgSTR1 As New String(String.Empty)
        Dim msgSTR2 As New String(String.Empty)
        Dim msgSTR3 As New String(String.Empty)
        Dim msgSTR4 As New String(String.Empty)
        Dim sCodLoja As String = New String(String.Empty)
        Dim sCodQv As String = New String(String.Empty)
        Dim sBarCodes As String = New String(String.Empty)
        Dim dtVendaPag As New DataTable
        Dim dtItens As New DataTable
        ' Sum of every surcharge printed in sale blocks, shown in the final totals when there is
        ' no late-days interest.
        Dim dTotalAcrescimo As Decimal = Decimal.Zero
        Dim dLiquido As Decimal = Decimal.Zero
        Dim dDesconto As Decimal = Decimal.Zero
        Dim dBruto As Decimal = Decimal.Zero
        ' Amount due: each distinct movement's VLR_PAGAMENTO counted once, plus balance, charges
        ' and interest.
        Dim vlr_pgmto As Decimal = Decimal.Zero
        ' Set only after the report file is opened, so Finally disposes the stream only when it
        ' exists.
        Dim bArqAberto As Boolean = False

        Try

            ' The dAux accumulators and sNroVda are shared module state, so they must be zeroed
            ' before each run. Otherwise totals from an earlier report would carry over, and the
            ' first row would not start a new sale block.
            dtDiasAtraso = New TimeSpan
            dAux1 = Decimal.Zero
            dAux2 = Decimal.Zero
            dAux3 = Decimal.Zero
            dAux4 = Decimal.Zero
            dAux5 = Decimal.Zero
            dAux6 = Decimal.Zero
            daux7 = Decimal.Zero
            daux8 = Decimal.Zero
            vlr_pgmto = Decimal.Zero
            sNroVda = String.Empty
            ttRelatorio(iCount).sOrdem = oRetorno

            ' MontaStringSQL fills sSQL. The parameters below must match the placeholders it
            ' writes.
            MontaStringSQL(iCount, sSQL, vendaDataGridView, oTela)

            ' oSqlCMD and oTable are shared, so parameters and rows left from earlier reads are
            ' cleared first.
            oSqlCMD.Parameters.Clear()
            oTable.Clear()
            oSqlCMD.CommandText = sSQL
            oSqlCMD.Connection = GenericCommand.GenericConnection

            'Adiciona parâmetros para o Select
            oSqlCMD.Parameters.AddWithValue("@codCliente", publica.oCliDataRow("COD_CLIENTE"))

            ' The dependent-of-dependent row takes priority over the dependent row. If neither has
            ' a COD_CONSUMIDOR, @codConsumidor is not added.
            If publica.oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDepDataRow("COD_CONSUMIDOR"))
            ElseIf publica.oDepDataRow IsNot Nothing AndAlso GetValueDBNull(publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", publica.oDepDataRow("COD_CONSUMIDOR"))
            End If

            ' A Date left at its default means no bound. The times make the range cover both whole
            ' days. For example, dateDe and dateAte on the same day become that day's 00:00:00 to
            ' 23:59:59.
            If publica.dateDe <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataInicio", oData.DToS(publica.dateDe) & " 00:00:00")
                sLinha1 = oData.DToC(publica.dateDe)
            End If

            If publica.dateAte <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataFim", oData.DToS(publica.dateAte) & " 23:59:59")
                sLinha1 = IIf(sLinha1 <> String.Empty, sLinha1 & " ", "") & "Até " & oData.DToC(publica.dateAte)
            End If

            ' Client type "1" filters on status Q and any other type on A. Status D is always
            ' bound as @status2.
            If publica.oCliDataRow("COD_TIPO_CLIENTE") = "1" Then
                oSqlCMD.Parameters.AddWithValue("@status1", "Q")
            Else
                oSqlCMD.Parameters.AddWithValue("@status1", "A")
            End If
            oSqlCMD.Parameters.AddWithValue("@status2", "D")

            ' @status3 and @status4 are bound only when the built SQL uses both.
            If sSQL.Contains("@status3") AndAlso sSQL.Contains("@status4") Then

                oSqlCMD.Parameters.AddWithValue("@status3", "Q")
                oSqlCMD.Parameters.AddWithValue("@status4", "T")

            End If

            If sLinha1 <> String.Empty Then sLinha1 = "Posição " & sLinha1

            ' Any earlier alert is closed before a new one is shown. The Refresh calls repaint it,
            ' since the work below runs on the UI thread.
            FechaShow(oMsg)
            oMsg = New FrmShowAlert
            oMsg.lblMSG.Text = "Verificando Vendas!"
            oMsg.Show(oTela)

            oMsg.Refresh()
            oMsg.lblMSG.Refresh()


            ' Nothing is written or sent unless both queries succeed and return rows.
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "PRA103", Nothing, True) AndAlso oTable.Rows.Count > 0 Then

                ' Only the text changes here. The parameters bound above stay on the command and
                ' filter this second query the same way.
                oSqlCMD.CommandText = ComandoTxt.PRA103(vendaDataGridView)

                oMsg.lblMSG.Text = "Verificando Itens!"
                oMsg.Refresh()
                oMsg.lblMSG.Refresh()

                If oAdoSeven.GenericReadSql(dtItens, oSqlCMD, "Valor", Nothing, True) AndAlso dtItens.Rows.Count > 0 Then

                    AbreArqRPF(sFile, fs)
                    bArqAberto = True

                    If oLoja.sFantasia IsNot Nothing Then
                        ' The widths 20 + 1 + 23 + 1 + 33 add up to 78, matching the underscore
                        ' rule below.
                        sLinha1 = objSTR.PadR(oLoja.sFantasia.Trim, 20, " "c) & " " & objSTR.Space(23) & " " & objSTR.PadL(sLinha1, 33, " "c)
                        sLinha2 = objSTR.PadR((oLoja.sPriTitle), 17, " ") & " " & objSTR.PadR("PRA103-Produtos (Funcionário)", 31, " "c) & " " & objSTR.Space(0) & "Geração: " & oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " " & oData.HorarioAtual(0) & vbCrLf
                        sReplicate = objSTR.Replicate("_", 78)
                    Else
                        sLinha1 = objSTR.PadR("Sistema Kuiper", 20, " "c) & " " & objSTR.Space(23) & " " & objSTR.PadL(sLinha1, 33, " "c)
                        sLinha2 = objSTR.PadR(("a"), 17, " ") & " " & objSTR.PadR("PRA103-Produtos (Funcionário)", 31, " "c) & " " & objSTR.Space(0) & "Geração: " & oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " " & oData.HorarioAtual(0) & vbCrLf
                        sReplicate = objSTR.Replicate("_", 78)
                    End If

                    sLinha3 = "Empresa " & objSTR.PadR(publica.oCliDataRow("NOME_FANTASIA"), 40, " "c) & objSTR.Space(10) & "% Pagamento: " & objSTR.PadL(publica.oCliDataRow("PERCT_FATURA"), 6, " "c)
                    sReplicate2 = sReplicate
                    sLinha4 = "Cod.Loja Orçamen. Matricula       Nome                               Data"
                    sLinha5 = "Código        Produto                       Qtde     Valor  S"
                    sReplicate3 = sReplicate

                    ' Every header line is prefixed with "CAB=". The eight lines go into sBuffer
                    ' before any sale data.
                    sBuffer = "CAB=" & sLinha1 & vbCrLf &
                              "CAB=" & sLinha2 & vbCrLf &
                              "CAB=" & sReplicate & vbCrLf &
                              "CAB=" & sLinha3 & vbCrLf &
                              "CAB=" & sReplicate2 & vbCrLf &
                              "CAB=" & sLinha4 & vbCrLf &
                              "CAB=" & sLinha5 & vbCrLf &
                              "CAB=" & sReplicate3 & vbCrLf

                    For iCount2 = 0 To oTable.Rows.Count - 1

                        oMsg.lblMSG.Text = "Verificando " & iCount2 + 1
                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()

                        Dim oRowItens = oTable.Rows(iCount2)

                        ' sCodQv skips consecutive rows of the same movement. sBarCodes keeps a
                        ' "date+number;" key for each movement already counted, so a movement that
                        ' reappears later is not counted again.
                        If sCodQv <> oRowItens("NRO_MOVIMENTACAO") Then

                            If sBarCodes.IndexOf(oData.DToST(oRowItens("DTA_MOVIMENTACAO"), False) & oRowItens("NRO_MOVIMENTACAO") & ";") < 0 Then
                                ' Finds the totals row for this movement by number, date and
                                ' store.
                                Dim dvs = dtItens.Select("NRO_VENDA = '" & oRowItens("NRO_MOVIMENTACAO") & "' AND " & " DTA_VDA = '" & oData.DToST(oRowItens("DTA_MOVIMENTACAO"), False) & "' AND " & " COD_LOJA = '" & oRowItens("COD_LOJA") & "'")

                                If dvs.Count Then
                                    ' Sales with status T or Q add nothing to the amount due.
                                    ' Status D, or STS_DEVOLUCAO D, subtracts the payment. Any
                                    ' other status adds it.
                                    If dvs(0)("sts_venda").ToString.ToUpper <> "T" AndAlso dvs(0)("sts_venda").ToString.ToUpper <> "Q" Then
                                        If dvs.Count AndAlso dvs(0)("sts_venda").ToString.ToUpper = "D" OrElse dvs(0)("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                                            vlr_pgmto += oRowItens("VLR_PAGAMENTO") * -1
                                        Else
                                            vlr_pgmto += oRowItens("VLR_PAGAMENTO")
                                        End If
                                    End If
                                End If

                                sCodQv = oRowItens("NRO_MOVIMENTACAO")
                                sBarCodes = sBarCodes & oData.DToST(oRowItens("DTA_MOVIMENTACAO"), False) & oRowItens("NRO_MOVIMENTACAO") & ";"

                            End If
                        End If

                        ' A change of NRO_MOVIMENTACAO closes the previous sale block and opens a
                        ' new one.
                        If sNroVda <> oRowItens("NRO_MOVIMENTACAO") Then

                            ' Lets the alert repaint during long loops.
                            System.Windows.Forms.Application.DoEvents()

                            ' On the first row there is no previous sale to close.
                            If iCount2 > 0 Then

                                ' An error while totalling one sale is shown with the form as
                                ' owner, and the loop goes on.
                                Try

                                    oSqlCMD.Parameters.Clear()
                                    dtVendaPag.Clear()

                                    ' sNroVda, sDtaVda and sCodLoja still hold the previous sale
                                    ' here, because they are updated only after this block.
                                    Dim dv = dtItens.Select("NRO_VENDA = '" & sNroVda & "' AND " &
                                                                " DTA_VDA = '" & sDtaVda & "' AND " &
                                                                " COD_LOJA = '" & sCodLoja & "'")

                                    If dv.Count > 0 Then

                                        ' For example, VLR_LIQUIDO 90, VLR_OUTROS 5, VLR_FRETE 5
                                        ' and DESCONTO 10 give a net of 100 and a gross of 110.
                                        dLiquido = dv(0)("VLR_LIQUIDO") + dv(0)("VLR_OUTROS") + dv(0)("VLR_FRETE")
                                        dDesconto = dv(0)("DESCONTO")
                                        dBruto = dv(0)("VLR_LIQUIDO") + dv(0)("VLR_OUTROS") + dv(0)("DESCONTO") + dv(0)("VLR_FRETE")

                                        ' dPrazo was computed when this sale's block opened. A
                                        ' positive surcharge on a non-returned sale is printed and
                                        ' added to the shown net: with a net of 100 and dPrazo 3
                                        ' this shows 103.00. dAux1 still gets only 100, and the 3
                                        ' goes to dTotalAcrescimo.
                                        If dPrazo > 0 AndAlso dv(0)("sts_venda").ToString.ToUpper <> "D" AndAlso dv(0)("STS_DEVOLUCAO").ToString.ToUpper <> "D" Then

                                            dTotalAcrescimo = dTotalAcrescimo + dPrazo
                                            sBuffer += objSTR.PadR(" Acrescimo:   ", 67, " "c) & objSTR.PadL(Format(dPrazo, ",###,###,##0.00"), 10, " "c) & vbCrLf
                                            sBuffer = sBuffer & " Total Bruto:   " & objSTR.PadL(Format(dBruto, ",###,###,##0.00"), 10, " "c) & " Desconto:   " & objSTR.PadL(Format(dDesconto, ",###,###,##0.00"), 10, " "c) & " Total Líquido:   " & objSTR.PadL((Format(dLiquido + objAUX.FormatDec(dPrazo.ToString, 2, True), ",###,###,##0.00")), 10, " "c) & vbCrLf

                                            ' Cleared so the surcharge is not applied to a later
                                            ' sale.
                                            dPrazo = 0
                                            dAux1 = dAux1 + dLiquido


                                        ElseIf dv(0)("sts_venda").ToString.ToUpper = "D" OrElse dv(0)("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                                            sBuffer = sBuffer & " Total Bruto:   " & objSTR.PadL(Format(dBruto, ",###,###,##0.00"), 10, " "c) & " Desconto:   " & objSTR.PadL(Format(dDesconto * -1, ",###,###,##0.00"), 10, " "c) & " Total Líquido:   " & objSTR.PadL((Format(dLiquido * -1, ",###,###,##0.00")), 10, " "c) & vbCrLf
                                            dAux1 += dLiquido * -1
                                        Else
                                            sBuffer = sBuffer & " Total Bruto:   " & objSTR.PadL(Format(dBruto, ",###,###,##0.00"), 10, " "c) & " Desconto:   " & objSTR.PadL(Format(dDesconto, ",###,###,##0.00"), 10, " "c) & " Total Líquido:   " & objSTR.PadL((Format(dLiquido, ",###,###,##0.00")), 10, " "c) & vbCrLf
                                            dAux1 += dLiquido

                                        End If

                                    End If

                                Catch ex As Exception
                                    MessageBox.Show(oTela, ex.Message, "Pra103 - sub total", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End Try

                                sBuffer += vbCrLf

                            End If

                            ' A surcharge is computed only when the client has daily interest, no
                            ' due date and a DIAS_CARENCIA value. The previous sale's subtotal
                            ' must be printed first, since this overwrites dPrazo, which was
                            ' passed first.
                            If GetValueDBNull(publica.oCliDataRow("JUROS_DIA"), 0) > 0 AndAlso
                               publica.oCliDataRow("DTA_VENCIMENTO") Is DBNull.Value AndAlso
                               ((Not publica.oCliDataRow("DIAS_CARENCIA") Is DBNull.Value) OrElse GetValueDBNull(publica.oCliDataRow("DIAS_CARENCIA"), 0) > 0) Then

                                clsPrazo.DiasPrazo(dPrazo,
                                                   publica.oCliDataRow("DIAS_CARENCIA"),
                                                   oData.DToS(drEmpresa("DTA_FATURAMENTO")),
                                                   oTable.Rows(iCount2)("DTA_MOVIMENTACAO"),
                                                   publica.oCliDataRow("JUROS_DIA"),
                                                   oTable.Rows(iCount2)("VLR_PAGAMENTO"),
                                                   0)

                            End If

                            ' These keys identify the sale now open. They are read when it is
                            ' closed.
                            sNroVda = oRowItens("NRO_MOVIMENTACAO")
                            sDtaVda = oData.DToST(oRowItens("DTA_MOVIMENTACAO"), False)
                            sCodLoja = oRowItens("COD_LOJA")

                            ' Sale header row: store padded to 7, number, dependent code
                            ' right-aligned in 15, name in 30, then date.
                            sBuffer = sBuffer & objSTR.PadR(GetValueDBNull(oRowItens("COD_LOJA"), ""), 7, " "c) & " " & sNroVda & " " & objSTR.PadL(GetValueDBNull(oRowItens("COD_DEPENDENTE"), ""), 15, " "c) & "   " & objSTR.PadR(GetValueDBNull(oRowItens("NOME_CONSUMIDOR"), ""), 30, " ") & "    " & objSTR.PadR(oData.DToDT(oRowItens("DTA_MOVIMENTACAO")), 10, " "c) & vbCrLf

                        End If

                        ' Item row: code right-aligned in 13, description 25, quantity 8, value 9,
                        ' then item status.
                        sBuffer += objSTR.PadL(oRowItens("COD_PRODUTO"), 13, " "c) & "  " & objSTR.PadR(oRowItens("DSC_PRODUTO"), 25, " "c) & " " & objSTR.PadL(Format((oRowItens("QTD_PEDIDO")), "#,##0.00"), 8, " "c) & " " & objSTR.PadL(Format((oRowItens("VLR_ITEM")), "##,##0.00"), 9, " "c) & "  " & oRowItens("STS_ITEM_MOVIMENTACAO") & vbCrLf

                        ' The last row has no following change of sale, so its block is closed
                        ' here with the same rules as above.
                        If iCount2 = oTable.Rows.Count - 1 Then

                            Try

                                Dim dvs2 = dtItens.Select("NRO_VENDA = '" & oRowItens("NRO_MOVIMENTACAO") & "' AND " &
                                                            " DTA_VDA = '" & oData.DToST(oRowItens("DTA_MOVIMENTACAO"), False) & "' AND " &
                                                            " COD_LOJA = '" & oRowItens("COD_LOJA") & "'")

                                If dvs2.Count > 0 Then

                                    dLiquido = dvs2(0)("VLR_LIQUIDO") + dvs2(0)("VLR_OUTROS") + dvs2(0)("VLR_FRETE")
                                    dDesconto = dvs2(0)("DESCONTO")
                                    dBruto = dvs2(0)("VLR_LIQUIDO") + dvs2(0)("VLR_OUTROS") + dvs2(0)("DESCONTO") + dvs2(0)("VLR_FRETE")

                                    If dPrazo > 0 AndAlso dvs2(0)("sts_venda").ToString.ToUpper <> "D" AndAlso dvs2(0)("STS_DEVOLUCAO").ToString.ToUpper <> "D" Then

                                        dTotalAcrescimo = dTotalAcrescimo + dPrazo
                                        sBuffer += objSTR.PadR(" Acrescimo:   ", 67, " "c) & objSTR.PadL(Format(dPrazo, ",###,###,##0.00"), 10, " "c) & vbCrLf
                                        sBuffer = sBuffer & " Total Bruto:   " & objSTR.PadL(Format(dBruto, ",###,###,##0.00"), 10, " "c) & " Desconto:   " & objSTR.PadL(Format(dDesconto, ",###,###,##0.00"), 10, " "c) & " Total Líquido:   " & objSTR.PadL((Format(dLiquido + objAUX.FormatDec(dPrazo.ToString, 2, True), ",###,###,##0.00")), 10, " "c) & vbCrLf

                                        dPrazo = 0
                                        dAux1 = dAux1 + dLiquido


                                    ElseIf dvs2(0)("STS_VENDA").ToString.ToUpper = "D" OrElse dvs2(0)("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                                        sBuffer = sBuffer & " Total Bruto:   " & objSTR.PadL(Format(dBruto, ",###,###,##0.00"), 10, " "c) & " Desconto:   " & objSTR.PadL(Format(dDesconto * -1, ",###,###,##0.00"), 10, " "c) & " Total Líquido:   " & objSTR.PadL((Format(dLiquido * -1, ",###,###,##0.00")), 10, " "c) & vbCrLf
                                        dAux1 += dLiquido * -1
                                    Else
                                        sBuffer = sBuffer & " Total Bruto:   " & objSTR.PadL(Format(dBruto, ",###,###,##0.00"), 10, " "c) & " Desconto:   " & objSTR.PadL(Format(dDesconto, ",###,###,##0.00"), 10, " "c) & " Total Líquido:   " & objSTR.PadL((Format(dLiquido, ",###,###,##0.00")), 10, " "c) & vbCrLf
                                        dAux1 += dLiquido
                                    End If
                                End If

                            Catch ex As Exception
                                ' Unlike the subtotal above, this message box is shown without an
                                ' owner window.
                                MessageBox.Show(ex.Message)
                            End Try

                            sBuffer += vbCrLf

                        End If

                        oRowItens = Nothing
                    Next

                    sBuffer += vbCrLf & vbCrLf

                    ' The check below reads dAux4 (balance) and dAux5 (charges) after this call.
                    AtualizaSaldoEncargo(publica.oCliDataRow("COD_CLIENTE"), dAux4, dAux5)

                    If dAux4 > 0 OrElse dAux5 > 0 Then

                        sBuffer += " Sub-Total:   " & objSTR.Space(51) & objSTR.PadL(Format(dAux1, ",###,###,##0.00"), 14, " "c) & vbCrLf

                        sCodProd = String.Empty
                        ' The label becomes "Saldo", "Encargos" or "Saldo/Encargos", depending on
                        ' which amounts are positive.
                        sCodProd = IIf(dAux4 > 0, "Saldo", String.Empty)
                        sCodProd = sCodProd & IIf(dAux5 > 0, IIf(sCodProd <> String.Empty, "/Encargos", "Encargos"), "")

                        sBuffer = sBuffer & " " & objSTR.PadR(sCodProd, 14, " "c) & ": " & objSTR.Space(48) & objSTR.PadL(Format(dAux4 + dAux5, "###,###,##0.00"), 14, " "c) & vbCrLf
                        vlr_pgmto += dAux4 + dAux5

                    End If

                    If dtDiasAtraso.Days > 0 Then

                        Dim dAcrecimo As Decimal = Decimal.Zero

                        ' Interest is the total times days late times the daily rate percent. An
                        ' empty juros_dia counts as 0. For example, a total of 150 with 3 days at
                        ' 2 gives 150 × 6 / 100 = 9, so 159.00 is shown.
                        dAcrecimo = ((dAux1 + (dAux4 + dAux5)) * (dtDiasAtraso.Days * IIf(publica.oCliDataRow("juros_dia").ToString = "", Integer.Parse("0"), publica.oCliDataRow("juros_dia")) / 100))

                        sBuffer = sBuffer & " Total Geral com Juros: " & objSTR.Space(39) & objSTR.PadL(Format(objAUX.Trunca(dAcrecimo.ToString, 2) + (dAux1 + (dAux4 + dAux5)), "###,###,##0.00"), 14, " "c) & vbCrLf

                        vlr_pgmto += dAcrecimo
                    Else
                        ' Without late-days interest, the summed sale surcharges are shown and
                        ' added to the general total after rounding to 2 places.
                        If dTotalAcrescimo > 0 Then

                            sBuffer = sBuffer & " Total Acrescimo: " & objSTR.Space(47) & objSTR.PadL(Format(dTotalAcrescimo, "###,###,##0.00"), 14, " "c) & vbCrLf
                            sBuffer = sBuffer & " Total Geral: " & objSTR.Space(51) & objSTR.PadL(Format((dAux1 + (dAux4 + dAux5)) + objAUX.FormatDec(dTotalAcrescimo.ToString, 2, True), "###,###,##0.00"), 14, " "c) & vbCrLf
                        Else
                            sBuffer = sBuffer & " Total Geral: " & objSTR.Space(51) & objSTR.PadL(Format(dAux1 + (dAux4 + dAux5), "###,###,##0.00"), 14, " "c) & vbCrLf
                        End If

                    End If

                    ' "A Pagar" is printed only for a positive amount due.
                    If vlr_pgmto > 0 Then
                        sBuffer = sBuffer & " A Pagar: " & objSTR.Space(55) & objSTR.PadL(Format(vlr_pgmto, "###,###,##0.00"), 14, " "c) & vbCrLf
                    End If

                    ' The whole report is written at once and the stream closed before the file is
                    ' passed to SReport.EnvImp.
                    osFile.AddText(fs, sBuffer)

                    fs.Flush()
                    fs.Close()
                    fs.Dispose()

                    FechaShow(oMsg)
                    SReport.EnvImp("Relatório Gerado", ttRelatorio(iCount).sCodigo, sFile, oTela, ProPublicas.sCodLoja)

                End If
            End If

        Catch ex As Exception
            ' Callers get a new exception whose message is "Erro Pra103" followed by the original
            ' message.
            Throw New Exception("Erro Pra103" & vbNewLine & ex.Message)
        Finally
            ' The alert is closed on every path. A FileStream tolerates a second Dispose after the
            ' success path.
            FechaShow(oMsg)
            If bArqAberto AndAlso fs IsNot Nothing Then fs.Dispose()
        End Try

    End Sub

End Module
