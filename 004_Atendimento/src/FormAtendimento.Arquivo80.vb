' Builds the plain-text, 81-column "Documento Auxiliar de Venda - Orcamento" and returns it as one
' string. It reads three ticket settings first, then writes the issuer header from drEmpresa, the
' recipient from oCliDataRow and oDepDataRow, and quote data from _strOrcamento. After that it
' writes one line per qualifying row of ProdutoDataGridView, while summing quantity, discount and
' total. It ends with the totals footer, the payment and delivery dates, the customer address
' block, and the reference and observation texts wrapped at 80 characters. Throughout,
' msgImpressao names the current stage so that any failure is rethrown with that stage in its
' message.
Imports System.Text
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports TorneRia.publica

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the finished quote text with CRLF line ends from StringBuilder.AppendLine. It reads
    ''' form state but does not change it, except that it may write zeros into blank discount cells
    ''' of the product grid.
    ''' </summary>
    Private Function AlimentaArquivoOrcamento80() As String

        Dim strBuilder As New StringBuilder
        Dim Endereco As String = New String("")
        Dim Contato As String = New String("")
        Dim DescMerc As String = New String("")
        Dim CrtTelefone As String = New String("")
        ' Stage label for the error message in the Catch block. Each section overwrites it before
        ' doing work, so a failure reports the last stage that started.
        Dim msgImpressao As String = New String("")
        Dim DscRazao As String = New String("")
        Dim Razao As String = New String("")
        ' Running sums filled by the product loop. TotalProduto adds quantities, TotalDesc adds
        ' cell 21 and VlrTotGeral adds cell 30 for rows whose type is not "T". AcumulaServico adds
        ' cell 30 for "T" rows only.
        Dim TotalProduto As Decimal = 0
        Dim TotalDesc As Decimal = 0
        Dim VlrTotGeral As Decimal = 0
        Dim AcumulaServico As Decimal = 0


        Try
            msgImpressao = "config Desc"
            ' Station-level "Desconto" setting. A blank value defaults to "S", and after
            ' uppercasing only "S" selects the layout with the percent column; any other value
            ' uses the wider description layout.
            Configuracao(Me, "Ticket", "Desconto", DescMerc, ConfiguracaoEnum.Estacao, , sCodLoja)
            If DescMerc = "" Then DescMerc = "S"
            DescMerc = DescMerc.ToUpper

            msgImpressao = "config Desc"
            ' Store-level "Loja Razao" setting, which defaults to "N". "S" prints the company's
            ' legal name in the header; anything else prints the trade name.
            Configuracao(Me, "Ticket", "Loja Razao", Razao, ConfiguracaoEnum.Loja, , sCodLoja)
            If Razao = "" Then Razao = "N"
            Razao = Razao.ToUpper

            msgImpressao = "config Desc"
            ' Store-level "Cliente Razao" setting, which defaults to "S". It chooses the
            ' customer's legal name or trade name for the recipient line only. The address block
            ' further down always uses RAZAO_SOCIAL.
            Configuracao(Me, "Ticket", "Cliente Razao", DscRazao, ConfiguracaoEnum.Loja, , sCodLoja)
            If DscRazao = "" Then DscRazao = "S"
            DscRazao = DscRazao.ToUpper

            ' Inside this block, members written with a leading dot (sNRO_ORCAMENTO,
            ' iNRO_DIAS_PRAZO, sDTA_ORCAMENTO and so on) are read from _strOrcamento.
            With _strOrcamento
                strBuilder.AppendLine(objSTR.PadC("", 81, "*"))
                strBuilder.AppendLine(objSTR.PadC("DOCUMENTO AUXILIAR DE VENDA -  ORCAMENTO", 81, " "))
                strBuilder.AppendLine(objSTR.PadC("NAO E DOCUMENTO FISCAL - NAO E VALIDO COMO RECIBO E COMO GARANTIA DE MERCADORIA -", 82, " "))
                strBuilder.AppendLine(objSTR.PadC("NAO COMPROVA PAGAMENTO", 81, " "))
                strBuilder.AppendLine(objSTR.PadC("", 81, "*"))
                strBuilder.AppendLine(objSTR.PadC("Identificacao do Estabelecimento Emitente", 81, " "))

                ' Name padded right to 50 plus CNPJ padded left to 31 gives the full 81 columns.
                If Razao = "S" Then
                    strBuilder.AppendLine(objSTR.PadR(drEmpresa("DSC_RAZAO_SOCIAL").ToString, 50, " ") & objSTR.PadL("C.N.P.J. " & objSTR.FormatCnpjCpf(drEmpresa("NRO_CNPJ").ToString), 31, " "))
                Else
                    strBuilder.AppendLine(objSTR.PadR(drEmpresa("DSC_FANTASIA").ToString, 50, " ") & objSTR.PadL("C.N.P.J. " & objSTR.FormatCnpjCpf(drEmpresa("NRO_CNPJ").ToString), 31, " "))
                End If

                ' Joins street, number and district. For example, "Rua A", "10" and "Centro"
                ' become "Rua A 10 - Centro". The " - " separator is added only when something is
                ' already in Endereco.
                If Not CStr(drEmpresa("DSC_ENDERECO").ToString.Trim) = "" Then Endereco = CStr(drEmpresa("DSC_ENDERECO").ToString.Trim)
                If Not drEmpresa("NRO_IMOVEL").ToString.Trim = "" Then Endereco &= " " & CStr(drEmpresa("NRO_IMOVEL").ToString.Trim)
                If Not drEmpresa("DSC_BAIRRO").ToString.Trim = "" Then
                    If Not Endereco = "" Then Endereco &= " - "
                    Endereco &= drEmpresa("DSC_BAIRRO").ToString.Trim
                End If
                ' Address takes 60 columns and phone 21, so the phone sits flush with the right
                ' margin.
                strBuilder.AppendLine(objSTR.PadR(Endereco, 60, " ") & objSTR.PadL("Tel: " & drEmpresa("NRO_TELEFONE").ToString.Trim, 21, " "))
                strBuilder.AppendLine(objSTR.PadC("Identificacao do Destinatario", 81, " "))

                ' Without a selected customer, only the bare "Cliente: " label is printed and the
                ' address block further down is skipped.
                If oCliDataRow IsNot Nothing Then

                    If DscRazao = "S" Then
                        strBuilder.AppendLine(objSTR.PadR("Cliente: " & oCliDataRow("RAZAO_SOCIAL").ToString(), 55, " ") & objSTR.PadL("CNPJ/CPF: " & oCliDataRow("CNPJ_CPF").ToString(), 26, " "))
                    Else
                        strBuilder.AppendLine(objSTR.PadR("Cliente: " & oCliDataRow("NOME_FANTASIA").ToString(), 55, " ") & objSTR.PadL("CNPJ/CPF: " & oCliDataRow("CNPJ_CPF").ToString(), 26, " "))
                    End If

                Else
                    strBuilder.AppendLine("Cliente: ")
                End If

                ' The dependent line appears only when a dependent row is selected.
                If Not oDepDataRow Is Nothing Then
                    strBuilder.AppendLine(objSTR.PadR("Dependente: " & CStr(oDepDataRow("COD_DEPENDENTE").ToString) & " - " & CStr(oDepDataRow("NOME_CONSUMIDOR").ToString), 81, " "))
                End If

                ' The same quote number is printed twice: once as the document number and once
                ' right-aligned as "Orcamento".
                strBuilder.AppendLine(objSTR.PadR("No. Documento: " & .sNRO_ORCAMENTO & "  No. Documento Fiscal: __________________", 56, " ") & objSTR.PadL("Orcamento: " & .sNRO_ORCAMENTO, 25, " "))
                strBuilder.AppendLine(objSTR.PadR("Vend.: " & _drVendedor.Item("COD_USUARIO_SISTEMA") & " - " & _drVendedor.Item("DSC_USUARIO_SISTEMA"), 81, " "))
                strBuilder.AppendLine(objSTR.PadC("", 81, "-"))
                ' Column widths add up to 81 in both layouts: 14+24+3+9+7+5+1+9+9 with the percent
                ' column, or 14+30+3+9+7+9+9 without it. The six columns freed by dropping the
                ' percent column go to the description.
                If DescMerc = "S" Then

                    strBuilder.AppendLine(objSTR.PadR("Codigo", 14, " ") & _
                                          objSTR.PadR("Descricao", 24, " ") & _
                                          objSTR.PadL("Un", 3, " ") & _
                                          objSTR.PadL("Unitario", 9, " ") & _
                                          objSTR.PadL("Qtde", 7, " ") & _
                                          objSTR.PadC("%", 5, " ") & Space(1) & _
                                          objSTR.PadL("Desconto", 9, " ") & _
                                          objSTR.PadL("Total", 9, " "))
                Else
                    strBuilder.AppendLine(objSTR.PadR("Codigo", 14, " ") & _
                                           objSTR.PadR("Descricao", 30, " ") & _
                                           objSTR.PadL("Un", 3, " ") & _
                                           objSTR.PadL("Unitario", 9, " ") & _
                                           objSTR.PadL("Qtde", 7, " ") & _
                                           objSTR.PadL("Desconto", 9, " ") & _
                                           objSTR.PadL("Total", 9, " "))
                End If

                strBuilder.AppendLine(objSTR.PadC("", 81, "-"))

                ' The grand total starts again from zero on every call, so repeated printing of
                ' the same quote does not add up.
                VlrTotGeral = 0

                msgImpressao = "Produtos"


                ' Walks every grid row, but only rows that pass the filter below are printed and
                ' summed.
                For X As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                    With ProdutoDataGridView.Rows(X)
                        msgImpressao = "Prod Status"
                        ' A row is printed only when its quantity (cell 14) is filled and not zero
                        ' and its status (cell 7) is filled and not "C". If either cell holds
                        ' Nothing, ToString throws, and the error is reported with stage "Prod
                        ' Status".
                        If .Cells(14).Value.ToString <> "" AndAlso .Cells(7).Value.ToString <> "" AndAlso .Cells(14).Value <> 0 AndAlso Not .Cells(7).Value.ToString = "C" Then
                            msgImpressao = "Prod Desconto"

                            ' Blank discount cells (21 and 22) are set to zero in the grid itself,
                            ' so the formatting and summing below never meet DBNull or empty text.
                            If .Cells(21).Value Is DBNull.Value OrElse .Cells(21).Value Is Nothing OrElse .Cells(21).Value.ToString = "" Then .Cells(21).Value = Convert.ToDecimal("0,00")
                            If .Cells(22).Value Is DBNull.Value OrElse .Cells(22).Value Is Nothing OrElse .Cells(22).Value.ToString = "" Then .Cells(22).Value = Convert.ToDecimal("0,00")
                            ' The label records both flags, so an error message shows which of the
                            ' four line layouts was being built.
                            msgImpressao = "Desc " & DescMerc & " Tecnica " & _bTecnica
                            If DescMerc = "S" Then
                                ' When _bTecnica is set, the description comes from cell 110
                                ' instead of cell 3; the other columns are the same. Here the
                                ' percent (cell 20) is 6 wide, matching the header's 5-wide "%"
                                ' plus the one space.
                                If _bTecnica Then
                                    strBuilder.AppendLine(objSTR.PadR(.Cells(2).Value, 14, " ") & _
                                                          objSTR.PadR(.Cells(110).Value, 24, " ") & _
                                                          objSTR.PadL(.Cells(4).Value, 3, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(12).Value, iCasasVlr, True), 9, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, iCasasQtd, True), 7, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(20).Value, iCasasVlr, True), 6, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(22).Value, iCasasVlr, True), 9, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, iCasasVlr, True), 9, " "))
                                Else
                                    strBuilder.AppendLine(objSTR.PadR(.Cells(2).Value, 14, " ") & _
                                                          objSTR.PadR(.Cells(3).Value, 24, " ") & _
                                                          objSTR.PadL(.Cells(4).Value, 3, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(12).Value, iCasasVlr, True), 9, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, iCasasQtd, True), 7, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(20).Value, iCasasVlr, True), 6, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(22).Value, iCasasVlr, True), 9, " ") & _
                                                          objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, iCasasVlr, True), 9, " "))
                                End If
                            Else


                                ' Unit price (cell 12) is taken into a Decimal before formatting,
                                ' which fails for non-numeric content. This layout prints no
                                ' percent column.
                                Dim vlrCalc As Decimal = .Cells(12).Value

                                If _bTecnica Then
                                    strBuilder.AppendLine(objSTR.PadR(.Cells(2).Value, 14, " ") & _
                                                                objSTR.PadR(.Cells(110).Value, 30, " ") & _
                                                                objSTR.PadL(.Cells(4).Value, 3, " ") & _
                                                                objSTR.PadL(objAUX.FormatDec(vlrCalc, iCasasVlr, True), 9, " ") & _
                                                                objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, iCasasQtd, True), 7, " ") & _
                                                                objSTR.PadL(objAUX.FormatDec(.Cells(22).Value, iCasasVlr, True), 9, " ") & _
                                                                objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, iCasasVlr, True), 9, " "))
                                Else
                                    strBuilder.AppendLine(objSTR.PadR(.Cells(2).Value, 14, " ") & _
                                                                 objSTR.PadR(.Cells(3).Value, 30, " ") & _
                                                                 objSTR.PadL(.Cells(4).Value, 3, " ") & _
                                                                 objSTR.PadL(objAUX.FormatDec(vlrCalc, iCasasVlr, True), 9, " ") & _
                                                                 objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, iCasasQtd, True), 7, " ") & _
                                                                 objSTR.PadL(objAUX.FormatDec(.Cells(22).Value, iCasasVlr, True), 9, " ") & _
                                                                 objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, iCasasVlr, True), 9, " "))
                                End If

                            End If
                            msgImpressao = "Somatorio"
                            ' Rows of type "T" are kept out of the quantity, discount and product
                            ' totals. Their line totals go only to AcumulaServico. Note that the
                            ' sum uses cell 21, while the printed discount column shows cell 22.
                            If .Cells(7).Value <> "T" Then
                                TotalProduto += .Cells(14).Value
                                TotalDesc += .Cells(21).Value
                                VlrTotGeral += .Cells(30).Value
                            Else
                                AcumulaServico += .Cells(30).Value
                            End If
                        End If
                    End With
                Next

                msgImpressao = "rodape"
                strBuilder.AppendLine(objSTR.PadC("", 81, "-"))
                ' The cashier discount is always printed as a fixed "0,00"; no computed value
                ' feeds it.
                strBuilder.AppendLine("Des.Caixa R$" & objSTR.PadL("0,00", 10))

                ' Makes the "T" total positive so it can be subtracted. For example, rows summing
                ' to -20 give 20 here.
                If AcumulaServico < 0 Then
                    AcumulaServico *= -1
                End If

                ' SubTotal is the product total minus the "T" total, shown only when positive. For
                ' example, 150 - 20 prints 130, and 20 - 30 prints nothing.
                If VlrTotGeral - AcumulaServico > 0 Then
                    strBuilder.AppendLine("SubTotal  R$" & objSTR.PadL(objAUX.FormatDec(VlrTotGeral - AcumulaServico, iCasasVlr, True), 10))
                End If

                ' The "Acrescimo" (surcharge) line appears only for a positive service value
                ' stored on the quote.
                If _strOrcamento.dVLR_SERVICO > 0 Then
                    strBuilder.AppendLine("Acrescimo R$" & objSTR.PadL(objAUX.FormatDec(_strOrcamento.dVLR_SERVICO, iCasasVlr, True), 10))
                End If

                msgImpressao = "frete"
                ' The freight block appears only for positive freight. Its code line is added only
                ' when a freight type code is set.
                If _strOrcamento.dVLR_FRETE > 0 Then
                    If Not _strOrcamento.sCOD_TIPO_FRETE Is Nothing AndAlso Not _strOrcamento.sCOD_TIPO_FRETE = "" Then
                        strBuilder.AppendLine("Codigo Frete " & objSTR.PadL(_strOrcamento.sCOD_TIPO_FRETE & "-" & _strOrcamento.sDSC_TIPO_FRETE, 30))
                    End If
                    strBuilder.AppendLine("Frete R$" & objSTR.PadL(objAUX.FormatDec(_strOrcamento.dVLR_FRETE, iCasasVlr, True), 10))
                End If
                ' The dotted label takes 54 columns, then quantity, discount and total take 9
                ' each, for 81 in all. The quantity and discount come from the loop sums, while
                ' the last column is dVLR_ORCAMENTO from the quote, not a value computed here.
                strBuilder.AppendLine(objSTR.PadR("Total da Compra", 54, ".") & objSTR.PadL(objAUX.FormatDec(TotalProduto, iCasasQtd, True), 9, " ") & objSTR.PadL(objAUX.FormatDec(TotalDesc, iCasasVlr, True), 9, " ") & objSTR.PadL(objAUX.FormatDec(_strOrcamento.dVLR_ORCAMENTO, iCasasVlr, True), 9, " "))

                strBuilder.AppendLine(objSTR.PadC("", 81, "-"))
                strBuilder.AppendLine()

                msgImpressao = "dias de entrega"
                ' Each date is the quote date (sDTA_ORCAMENTO, parsed by SToD) plus the given
                ' number of days, formatted by DToC. For example, a 30-day payment term prints the
                ' date 30 days after the quote. The separator lines are added only when at least
                ' one of the two dates is printed.
                If .iNRO_DIAS_ENTREGA > 0 OrElse .iNRO_DIAS_PRAZO > 0 Then

                    If .iNRO_DIAS_PRAZO > 0 Then
                        strBuilder.AppendLine(objSTR.PadR("Prazo Pagamento", 54, ".") & objSTR.PadL(_oData.DToC(_oData.SToD(.sDTA_ORCAMENTO).AddDays(.iNRO_DIAS_PRAZO)), 10, " "))
                    End If

                    If .iNRO_DIAS_ENTREGA > 0 Then
                        strBuilder.AppendLine(objSTR.PadR("Prazo Entrega", 54, ".") & objSTR.PadL(_oData.DToC(_oData.SToD(.sDTA_ORCAMENTO).AddDays(.iNRO_DIAS_ENTREGA)), 10, " "))
                    End If

                    strBuilder.AppendLine(objSTR.PadC("", 81, "-"))
                    strBuilder.AppendLine()

                End If
                msgImpressao = "cliente"
                ' In the customer block, each line is printed only when its field is not empty.
                ' Labels are padded with dots to 15 columns before the ":  ".
                If oCliDataRow IsNot Nothing Then
                    strBuilder.AppendLine(oCliDataRow("COD_CLIENTE").ToString & " - " & oCliDataRow("RAZAO_SOCIAL").ToString)
                    If oCliDataRow("MUNICIPIO").ToString <> "" Then strBuilder.AppendLine(objSTR.PadR("Cidade", 15, ".") & ":  " & oCliDataRow("MUNICIPIO").ToString)
                    If oCliDataRow("NOME_LOGRADOURO").ToString <> "" Then strBuilder.AppendLine(objSTR.PadR("Rua", 15, ".") & ":  " & oCliDataRow("NOME_LOGRADOURO").ToString & IIf(oCliDataRow("NRO_IMOVEL").ToString <> "", ", " & oCliDataRow("NRO_IMOVEL").ToString, ""))
                    If oCliDataRow("COMPLEMENTO").ToString <> "" Then strBuilder.AppendLine(objSTR.PadR("Complemento", 15, ".") & ":  " & oCliDataRow("COMPLEMENTO").ToString)
                    If oCliDataRow("BAIRRO").ToString <> "" Then strBuilder.AppendLine(objSTR.PadR("Bairro", 15, ".") & ":  " & oCliDataRow("BAIRRO").ToString)
                    If oCliDataRow.Item("NRO_FONE").ToString <> "" Then
                        ' The area code is wrapped as "(DDD) " before the number, and only when it
                        ' is filled.
                        If oCliDataRow.Item("NRO_DDD").ToString <> "" Then CrtTelefone = "(" & oCliDataRow.Item("NRO_DDD").ToString & ") "
                        CrtTelefone &= oCliDataRow.Item("NRO_FONE").ToString
                        strBuilder.AppendLine(objSTR.PadR("Telefone", 15, ".") & ":  " & CrtTelefone)
                    End If
                    If oCliDataRow.Item("NRO_CELULAR").ToString <> "" Then
                        ' CrtTelefone is reused here; it is replaced by the mobile number, not
                        ' appended to.
                        CrtTelefone = oCliDataRow.Item("NRO_CELULAR").ToString
                        strBuilder.AppendLine(objSTR.PadR("Celular", 15, ".") & ":  " & CrtTelefone)
                    End If
                End If

                strBuilder.AppendLine()
                ' The quote date, formatted by SToC, is right-aligned to column 81.
                strBuilder.AppendLine(objSTR.PadL(_oData.SToC(.sDTA_ORCAMENTO), 81, " "))
                strBuilder.AppendLine(objSTR.PadC("E vedada a autenticacao deste documento.", 81, " "))

                'Referencia
                msgImpressao = "Referencia"
                ' The quote's own reference takes priority. A non-Nothing value, even an empty
                ' one, prints the heading. Longer text is cut into 80-character lines using the
                ' trimmed length. For example, 170 characters give two full lines (170 \ 80) and
                ' one line of 10 characters (170 Mod 80).
                If _strOrcamento.sDSC_REFERENCIA IsNot Nothing Then
                    Dim QTD_Texto_Por_Linha As Integer = 0
                    Dim RESTO As Integer = 0
                    strBuilder.AppendLine()
                    strBuilder.AppendLine("Referência:")

                    If _strOrcamento.sDSC_REFERENCIA.ToString.Trim.Length <= 80 Then
                        strBuilder.AppendLine(objSTR.PadR(_strOrcamento.sDSC_REFERENCIA, 81, " "))
                    Else
                        RESTO = _strOrcamento.sDSC_REFERENCIA.ToString.Trim.Length Mod 80
                        QTD_Texto_Por_Linha = _strOrcamento.sDSC_REFERENCIA.ToString.Trim.Length \ 80

                        For I As Integer = 0 To QTD_Texto_Por_Linha - 1
                            strBuilder.AppendLine(objSTR.PadR(_strOrcamento.sDSC_REFERENCIA.Substring(I * 80, 80), 81, " "))
                        Next

                        If RESTO > 0 Then
                            strBuilder.AppendLine(objSTR.PadR(_strOrcamento.sDSC_REFERENCIA.Substring(QTD_Texto_Por_Linha * 80, RESTO), 81, " "))
                        End If
                    End If
                ElseIf _strEntrega.sDSC_REFERENCIA IsNot Nothing Then
                    ' The delivery record's reference is used only when the quote's reference is
                    ' Nothing. It is wrapped into 80-character lines with the same arithmetic.
                    Dim QTD_Texto_Por_Linha As Integer = 0
                    Dim RESTO As Integer = 0
                    strBuilder.AppendLine()
                    strBuilder.AppendLine("Referência:")
                    If _strEntrega.sDSC_REFERENCIA.ToString.Trim.Length <= 80 Then
                        strBuilder.AppendLine(objSTR.PadR(_strEntrega.sDSC_REFERENCIA, 81, " "))
                    Else
                        RESTO = _strEntrega.sDSC_REFERENCIA.ToString.Trim.Length Mod 80
                        QTD_Texto_Por_Linha = _strEntrega.sDSC_REFERENCIA.ToString.Trim.Length \ 80
                        For I As Integer = 0 To QTD_Texto_Por_Linha - 1
                            strBuilder.AppendLine(objSTR.PadR(_strEntrega.sDSC_REFERENCIA.Substring(I * 80, 80), 81, " "))
                        Next
                        If RESTO > 0 Then
                            strBuilder.AppendLine(objSTR.PadR(_strEntrega.sDSC_REFERENCIA.Substring(QTD_Texto_Por_Linha * 80, RESTO), 81, " "))
                        End If
                    End If
                End If

                'observacao
                msgImpressao = "observacao"
                ' The observation follows the same rule as the reference: it is printed when not
                ' Nothing and split into 80-character lines plus one remainder line. There is no
                ' fallback source for it.
                If _strOrcamento.sDSC_OBSERVACAO IsNot Nothing Then
                    Dim QTD_Texto_Por_Linha As Integer = 0
                    Dim RESTO As Integer = 0
                    strBuilder.AppendLine()
                    strBuilder.AppendLine("Observação:")
                    If _strOrcamento.sDSC_OBSERVACAO.ToString.Trim.Length <= 80 Then
                        strBuilder.AppendLine(objSTR.PadR(_strOrcamento.sDSC_OBSERVACAO, 81, " "))
                    Else
                        RESTO = _strOrcamento.sDSC_OBSERVACAO.ToString.Trim.Length Mod 80
                        QTD_Texto_Por_Linha = _strOrcamento.sDSC_OBSERVACAO.ToString.Trim.Length \ 80
                        For I As Integer = 0 To QTD_Texto_Por_Linha - 1
                            strBuilder.AppendLine(objSTR.PadR(_strOrcamento.sDSC_OBSERVACAO.Substring(I * 80, 80), 81, " "))
                        Next
                        If RESTO > 0 Then
                            strBuilder.AppendLine(objSTR.PadR(_strOrcamento.sDSC_OBSERVACAO.Substring(QTD_Texto_Por_Linha * 80, RESTO), 81, " "))
                        End If
                    End If
                End If

                msgImpressao = "alimenta Ticket"

                ' Returning from inside the With and Try blocks ends the method. Any exception
                ' raised up to this point goes to the Catch below.
                Return strBuilder.ToString

            End With


        Catch ex As Exception
            ' Rethrows with the method name, the last stage label and the original message joined
            ' into one text. The caller sees where the build stopped without needing the original
            ' exception.
            Throw New Exception("Erro AlimentaArquivoOrcamento80 (" & msgImpressao & ")" & vbCrLf & ex.Message)
        End Try


    End Function

End Class
