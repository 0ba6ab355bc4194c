' Builds the 110-column plain-text budget (orçamento) ticket and returns it as one string. The
' inputs are the open order structure _strOrcamento, the company row drEmpresa, the seller row
' _drVendedor, the customer and dependent rows shared through TorneRia.Publica, and the rows of
' ProdutoDataGridView. Three ticket settings are read first: one decides whether discount columns
' appear, and two decide whether the store and the customer print by legal name or by trade name.
' The product grid is walked once; each qualifying row is printed while its quantity, discount and
' totals are added up. The totals, due dates, customer block, and reference and observation text
' follow, the last two wrapped at fixed widths. Empty discount cells in the grid are overwritten
' with zero as a side effect.
Imports Almevik.ClassEstrutura
Imports Almevik.ClassNegocio
Imports Auxiliares
Imports Auxiliares.Constantes
Imports ImpressoraFiscal
Imports Boleto
Imports System.Drawing.Printing
Imports ZenreRa
Imports Microsoft.Win32
Imports Almevik.ComunicacaoEntrePDVs
Imports Microsoft.Reporting.WinForms
Imports System.Text
Imports Conexao

Partial Public Class FormAtendimento
    Inherits Form

#Region "Atributos"

#End Region

#Region "Carrega Orçamento"

#Region "Layout Ticket 110"

    ''' <summary>
    ''' Returns the finished ticket text, or throws a new exception naming the section that was
    ''' running. The header, identification and document-number lines are built to 110 characters,
    ''' for example 79 + 31 for the store name and CNPJ, 89 + 21 for address and phone, and 84 + 26
    ''' for the customer. Item rows and the "Total da Compra" line are built to 104.
    ''' </summary>
    Private Function AlimentaArquivoOrcamento110() As String

        Dim sTicket As New StringBuilder
        Dim sCidade As New String(String.Empty)
        Dim sCepNeg As New String(String.Empty)
        Dim sFoneEmp As New String(String.Empty)

        Dim sMostraDesconto As New String(String.Empty)
        Dim sRznLoja As New String(String.Empty)
        Dim sRznCli As New String(String.Empty)

        ' Holds the name of the section being built, so the rethrown error can say where the
        ' failure happened; each block below updates it before it starts.
        Dim sLoc As String = "Config Desc"
        ' iA, iB and iL are reused: iA is the grid row index and also the chunk index when long
        ' texts are wrapped; iB counts full chunks and iL holds the leftover length.
        Dim iA As Integer
        Dim iB As Integer
        Dim iL As Integer

        ' Accumulators filled in the item loop. dTotalProdutos and dTotalServicos feed only the
        ' SubTotal line; the final total prints the stored order value instead.
        Dim dTotalProdutos As Decimal = 0
        Dim dTotalDesconto As Decimal = 0
        Dim dTotalServicos As Decimal = 0
        Dim dTotalQtde As Decimal = 0
        Dim dDesconto As Decimal = 0

        Try
            sLoc = "Config Desc"
            ' The setting is read back through sMostraDesconto. An empty result defaults to "S"
            ' (discount columns shown), and upper-casing makes "s" behave the same.
            Almevik.ProPublicas.Configuracao(Me, "Ticket", "Desconto", sMostraDesconto, 2)
            If sMostraDesconto = String.Empty Then sMostraDesconto = "S"
            sMostraDesconto = sMostraDesconto.ToUpper

            ' The store name defaults to "N", so the trade name (DSC_FANTASIA) prints unless this
            ' setting says "S".
            Almevik.ProPublicas.Configuracao(Me, "Ticket", "Loja Razao", sRznLoja, 2)
            If sRznLoja = String.Empty Then sRznLoja = "N"
            sRznLoja = sRznLoja.ToUpper

            ' The customer name defaults to "S", so RAZAO_SOCIAL prints unless this setting says
            ' otherwise. This affects only the destinatário line, not the customer block near the
            ' end.
            Almevik.ProPublicas.Configuracao(Me, "Ticket", "Cliente Razao", sRznCli, 2)
            If sRznCli = String.Empty Then sRznCli = "S"
            sRznCli = sRznCli.ToUpper

            ' Members that start with a dot below (.sNRO_ORCAMENTO, .sDTA_ORCAMENTO,
            ' .sDSC_REFERENCIA) come from _strOrcamento through this With block.
            With _strOrcamento

                sTicket.AppendLine(objSTR.PadC(String.Empty, 110, Chr(42)))
                sTicket.AppendLine(objSTR.PadC("DOCUMENTO AUXILIAR DE VENDA -  ORCAMENTO", 110, Chr(32)))
                sTicket.AppendLine(objSTR.PadC("NAO E DOCUMENTO FISCAL - NAO E VALIDO COMO RECIBO E COMO GARANTIA DE MERCADORIA -", 110, Chr(32)))
                sTicket.AppendLine(objSTR.PadC("NAO COMPROVA PAGAMENTO", 110, Chr(32)))
                sTicket.AppendLine(objSTR.PadC(String.Empty, 110, Chr(42)))

                '*************** Identificação do Estabelecimento Emitente *********************************************************************************************
                sTicket.AppendLine(objSTR.PadC("Identificacao do Estabelecimento Emitente", 110, Chr(32)))
                '-- razão social --
                If sRznLoja = "S" Then
                    sTicket.AppendLine(objSTR.PadR(drEmpresa.Item("DSC_RAZAO_SOCIAL").ToString(), 79, Chr(32)) _
                        & objSTR.PadL("C.N.P.J. " & objSTR.FormatCnpjCpf(drEmpresa.Item("NRO_CNPJ").ToString()), 31, Chr(32)))
                Else
                    sTicket.AppendLine(objSTR.PadR(drEmpresa.Item("DSC_FANTASIA").ToString(), 79, Chr(32)) _
                        & objSTR.PadL("C.N.P.J. " & objSTR.FormatCnpjCpf(drEmpresa.Item("NRO_CNPJ").ToString()), 31, Chr(32)))
                End If
                '-- endereço loja --
                If drEmpresa.Item("DSC_ENDERECO").ToString().Trim() <> String.Empty Then
                    ' Builds "street number - district" by adding each part only when it is not
                    ' blank. The " - " separator is added only if something came before it, so an
                    ' empty street and number give just the district.
                    sCidade = drEmpresa.Item("DSC_ENDERECO").ToString().Trim()
                End If

                If drEmpresa.Item("NRO_IMOVEL").ToString().Trim() <> String.Empty Then
                    sCidade &= Chr(32) & drEmpresa.Item("NRO_IMOVEL").ToString().Trim()
                End If

                If drEmpresa.Item("DSC_BAIRRO").ToString().Trim() <> String.Empty Then
                    If sCidade <> String.Empty Then sCidade &= " - "
                    sCidade &= drEmpresa.Item("DSC_BAIRRO").ToString().Trim()
                End If
                sTicket.AppendLine(objSTR.PadR(sCidade, 89, Chr(32)) _
                    & objSTR.PadL("Tel: " & drEmpresa.Item("NRO_TELEFONE").ToString().Trim(), 21, Chr(32)))

                sTicket.AppendLine(objSTR.PadC("Identificacao do Destinatario", 110, Chr(32)))
                ' With no customer loaded, only the bare "Cliente: " label prints. The later
                ' customer block is skipped in that case too.
                If Not TorneRia.Publica.oCliDataRow Is Nothing Then
                    If sRznCli = "S" Then
                        sTicket.AppendLine(objSTR.PadR("Cliente: " & TorneRia.Publica.oCliDataRow("RAZAO_SOCIAL").ToString(), 84, Chr(32)) _
                            & objSTR.PadL("CNPJ/CPF: " & TorneRia.Publica.oCliDataRow("CNPJ_CPF").ToString(), 26, Chr(32)))
                    Else
                        sTicket.AppendLine(objSTR.PadR("Cliente: " & TorneRia.Publica.oCliDataRow("NOME_FANTASIA").ToString(), 84, Chr(32)) _
                            & objSTR.PadL("CNPJ/CPF: " & TorneRia.Publica.oCliDataRow("CNPJ_CPF").ToString(), 26, Chr(32)))
                    End If
                Else
                    sTicket.AppendLine("Cliente: ")
                End If

                ' The dependent line appears only when a dependent row is set, padded on the right
                ' to the full 110 columns.
                If Not TorneRia.Publica.oDepDataRow Is Nothing Then
                    sTicket.AppendLine(objSTR.PadR("Dependente: " & TorneRia.Publica.oDepDataRow("COD_DEPENDENTE").ToString() & " - " & TorneRia.Publica.oDepDataRow("NOME_CONSUMIDOR").ToString(), 110, Chr(32)))
                End If

                ' The seller label joins the code and the description of _drVendedor; a Nothing or
                ' DBNull in either column reaches the & concatenation as it is.
                Dim sVend As String = "Vend.: " & _drVendedor("COD_USUARIO_SISTEMA") & " - " _
                                                & _drVendedor("DSC_USUARIO_SISTEMA")


                ' The order number appears twice, at the left beside a blank fiscal-document field
                ' and at the right as "Orcamento:", in 85 + 25 columns.
                sTicket.AppendLine(objSTR.PadR("No. Documento: " & .sNRO_ORCAMENTO & "  No. Documento Fiscal: __________________", 85, Chr(32)) _
                & objSTR.PadL("Orcamento: " & .sNRO_ORCAMENTO, 25, Chr(32)))
                sTicket.AppendLine(objSTR.PadR(sVend, 110, Chr(32)))

                sTicket.AppendLine(objSTR.PadC(String.Empty, 110, Chr(45)))
                ' The two header layouts both total 104 characters: 14+37+11+9+9+5+1+9+9 with the
                ' discount columns, and 14+51+11+9+9+10 without them. The extra 14 description
                ' characters make up for the dropped % and Desconto columns.
                If sMostraDesconto = "S" Then
                    sTicket.AppendLine(objSTR.PadR("Codigo", 14, Chr(32)) _
                                       & objSTR.PadR("Descricao", 37, Chr(32)) _
                                       & objSTR.PadR("Fabricante", 11, Chr(32)) _
                                       & objSTR.PadL("Valor ", 9, Chr(32)) _
                                       & objSTR.PadL("Qtde ", 9, Chr(32)) _
                                       & objSTR.PadC("%", 5, Chr(32)) & Space(1) _
                                       & objSTR.PadL("Desconto", 9, Chr(32)) _
                                       & objSTR.PadL("Total", 9, Chr(32)))
                Else
                    sTicket.AppendLine(objSTR.PadR("Codigo", 14, Chr(32)) _
                                       & objSTR.PadR("Descricao", 51, Chr(32)) _
                                       & objSTR.PadR("Fabricante", 11, Chr(32)) _
                                       & objSTR.PadL("Valor ", 9, Chr(32)) _
                                       & objSTR.PadL("Qtde ", 9, Chr(32)) _
                                       & objSTR.PadL("Total", 10, Chr(32)))

                End If

                sTicket.AppendLine(objSTR.PadC(String.Empty, 110, Chr(45)))

                dTotalProdutos = 0
                sLoc = "Produto"


                ' A row is printed and counted only when quantity (cell 14) and type (cell 7) are
                ' non-empty, the quantity is nonzero and the type is not "C". Every other row is
                ' skipped with no output.
                For iA = 0 To ProdutoDataGridView.Rows.Count - 1
                    With ProdutoDataGridView.Rows(iA)
                        If .Cells(14).Value.ToString() <> String.Empty _
                        AndAlso .Cells(7).Value.ToString() <> String.Empty _
                        AndAlso .Cells(14).Value <> 0 _
                        AndAlso .Cells(7).Value.ToString() <> "C" Then

                            ' A missing, DBNull or empty discount cell (21 or 22) is written back
                            ' into the grid as zero. The arithmetic and FormatDec calls below then
                            ' get a number, and the grid keeps the zero afterwards.
                            If .Cells(21).Value Is DBNull.Value OrElse .Cells(21).Value Is Nothing OrElse .Cells(21).Value.ToString() = "" Then
                                .Cells(21).Value = Convert.ToDecimal("0,00")

                            End If

                            If .Cells(22).Value Is DBNull.Value OrElse .Cells(22).Value Is Nothing OrElse .Cells(22).Value.ToString() = "" Then
                                .Cells(22).Value = Convert.ToDecimal("0,00")
                            End If

                            ' With discounts shown, each row prints unit value (12), quantity
                            ' (14), percent (20), discount (22) and line total (30). The widths
                            ' 13+1+36+1+10+1+8+1+8+1+6+8+1+9 add up to 104 and match the header.
                            If sMostraDesconto = "S" Then


                                ' _bTecnica only changes which cell gives the description: cell
                                ' 110 when it is set, cell 3 otherwise. Every other column is the
                                ' same in both branches.
                                If _bTecnica = True Then
                                    sTicket.AppendLine( _
                                                      objSTR.PadR(.Cells(2).Value, 13, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(110).Value, 36, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(105).Value, 10, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(12).Value, Almevik.ProPublicas.iCasasVlr, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, Almevik.ProPublicas.iCasasQtd, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(20).Value, Almevik.ProPublicas.iCasasVlr, True), 6, Chr(32)) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(22).Value, Almevik.ProPublicas.iCasasVlr, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, Almevik.ProPublicas.iCasasVlr, True), 9, Chr(32)))

                                Else
                                    sTicket.AppendLine( _
                                                      objSTR.PadR(.Cells(2).Value, 13, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(3).Value, 36, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(105).Value, 10, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(12).Value, Almevik.ProPublicas.iCasasVlr, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, Almevik.ProPublicas.iCasasQtd, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(20).Value, Almevik.ProPublicas.iCasasVlr, True), 6, Chr(32)) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(22).Value, Almevik.ProPublicas.iCasasVlr, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, Almevik.ProPublicas.iCasasVlr, True), 9, Chr(32)))
                                End If
                            Else

                                ' Division binds tighter than subtraction, so this is unit value
                                ' minus the per-unit share of the discount. For example, value 10,
                                ' discount 4 and quantity 2 give 10 - 4/2 = 8. The loop filter
                                ' guarantees the quantity is nonzero.
                                dDesconto = .Cells(12).Value - .Cells(22).Value / .Cells(14).Value

                                ' The layout without discounts prints the net unit value from
                                ' dDesconto in place of cell 12, with a 50-wide description. The
                                ' widths 13+1+50+1+10+1+8+1+8+1+10 again add up to 104.
                                If _bTecnica = True Then
                                    sTicket.AppendLine( _
                                                      objSTR.PadR(.Cells(2).Value, 13, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(110).Value, 50, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(105).Value, 10, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(CStr(dDesconto), Almevik.ProPublicas.iCasasVlr, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, Almevik.ProPublicas.iCasasQtd, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, Almevik.ProPublicas.iCasasVlr, True), 10, Chr(32)))

                                Else
                                    sTicket.AppendLine( _
                                                      objSTR.PadR(.Cells(2).Value, 13, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(3).Value, 50, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadR(.Cells(105).Value, 10, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(CStr(dDesconto), Almevik.ProPublicas.iCasasVlr, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(14).Value, Almevik.ProPublicas.iCasasQtd, True), 8, Chr(32)) _
                                                      & Space(1) _
                                                      & objSTR.PadL(objAUX.FormatDec(.Cells(30).Value, Almevik.ProPublicas.iCasasVlr, True), 10, Chr(32)))

                                End If

                            End If
                            ' Rows typed "T" add their line total to dTotalServicos only. All
                            ' other rows add quantity, discount (cell 21) and line total to the
                            ' product accumulators, so "T" rows never count toward Total da
                            ' Compra's quantity.
                            If .Cells(7).Value <> "T" Then

                                dTotalQtde += .Cells(14).Value

                                dTotalDesconto += .Cells(21).Value
                                dTotalProdutos += .Cells(30).Value
                            Else
                                dTotalServicos += .Cells(30).Value
                            End If

                        End If

                    End With

                Next iA
                sTicket.AppendLine(objSTR.PadC(String.Empty, 110, Chr(45)))

                ' A fixed zero cash-discount line, always printed, with the currency label built
                ' from character codes and the amount padded left with the Chr(0) fill.
                Const sTexto As String = "Des.Caixa " & Chr(82) & Chr(36)
                sTicket.AppendLine(sTexto _
                               & objSTR.PadL("0,00", 10, Chr(0)))

                ' The service total is made positive before the subtraction, so a service sum of
                ' -30 or +30 both reduce the subtotal by 30.
                If dTotalServicos < 0 Then
                    dTotalServicos = dTotalServicos * (-1)
                End If

                ' SubTotal prints only when the difference is positive. For example, products 150
                ' and services -30 give 150 - 30 = 120; products 20 and services 50 give no line
                ' at all.
                If dTotalProdutos - dTotalServicos > 0 Then
                    sTicket.AppendLine("SubTotal  " & Chr(82) & Chr(36) _
                                       & objSTR.PadL(objAUX.FormatDec(CStr(dTotalProdutos - dTotalServicos), Almevik.ProPublicas.iCasasVlr, True), 10, Chr(0)))
                End If
                sLoc = "Servico"
                ' The surcharge and freight amounts are turned into text with CStr, not FormatDec,
                ' so their decimals follow CStr rather than iCasasVlr.
                If _strOrcamento.dVLR_SERVICO > 0 Then
                    sTicket.AppendLine("Acrescimo " & Chr(82) & Chr(36) _
                                       & objSTR.PadL(CStr(_strOrcamento.dVLR_SERVICO), 10, Chr(0)))
                End If

                sLoc = "Frete"
                If _strOrcamento.dVLR_FRETE > 0 Then
                    ' The freight-type line needs a non-empty freight code as well as a positive
                    ' freight value; the freight amount itself prints whenever the value is
                    ' positive.
                    If _strOrcamento.sCOD_TIPO_FRETE IsNot Nothing _
                    AndAlso _strOrcamento.sCOD_TIPO_FRETE <> String.Empty Then
                        sTicket.AppendLine("Codigo Frete " & objSTR.PadL(_strOrcamento.sCOD_TIPO_FRETE & "-" & _strOrcamento.sDSC_TIPO_FRETE, 30, Chr(0)))
                    End If
                    sTicket.AppendLine("Frete " & Chr(82) & Chr(36) & objSTR.PadL(CStr(_strOrcamento.dVLR_FRETE), 10, Chr(0)))

                End If

                ' The final total uses the stored _strOrcamento.dVLR_ORCAMENTO, not the summed
                ' line totals, so surcharge and freight must already be included there. The
                ' 71+9+6+9+9 layout puts quantity and discount under their item columns.
                If sMostraDesconto = "S" Then
                    sTicket.AppendLine(objSTR.PadR("Total da Compra", 71, Chr(46)) _
                                       & objSTR.PadL(objAUX.FormatDec(CStr(dTotalQtde), Almevik.ProPublicas.iCasasQtd, True), 9, Chr(32)) _
                                       & Space(6) _
                                       & objSTR.PadL(objAUX.FormatDec(CStr(dTotalDesconto), Almevik.ProPublicas.iCasasVlr, True), 9, Chr(32)) _
                                       & objSTR.PadL(objAUX.FormatDec(CStr(_strOrcamento.dVLR_ORCAMENTO), Almevik.ProPublicas.iCasasVlr, True), 9, Chr(32)))
                Else
                    sTicket.AppendLine(objSTR.PadR("Total da Compra", 86, Chr(46)) _
                                       & objSTR.PadL(objAUX.FormatDec(CStr(dTotalQtde), Almevik.ProPublicas.iCasasQtd, True), 9, Chr(32)) _
                                       & objSTR.PadL(objAUX.FormatDec(CStr(_strOrcamento.dVLR_ORCAMENTO), Almevik.ProPublicas.iCasasVlr, True), 9, Chr(32)))

                End If

                sTicket.AppendLine(objSTR.PadC(String.Empty, 110, Chr(45)))

                sTicket.AppendLine()


                sLoc = "Dia Prazo"
                ' Each due date is the order date plus the given days. For example, an order dated
                ' on the 1st with iNRO_DIAS_PRAZO 30 prints the date 30 days later, in 54 + 10
                ' columns. The closing rule and blank line appear only if at least one of the two
                ' dates printed.
                If _strOrcamento.iNRO_DIAS_ENTREGA > 0 OrElse _strOrcamento.iNRO_DIAS_PRAZO > 0 Then

                    If _strOrcamento.iNRO_DIAS_PRAZO > 0 Then
                        sTicket.AppendLine(objSTR.PadR("Prazo Pagamento", 54, Chr(46)) _
                                           & objSTR.PadL(_oData.DToC(_oData.SToD(_strOrcamento.sDTA_ORCAMENTO).AddDays(_strOrcamento.iNRO_DIAS_PRAZO)), 10, Chr(32)))
                    End If
                    If _strOrcamento.iNRO_DIAS_ENTREGA > 0 Then
                        sTicket.AppendLine(objSTR.PadR("Prazo Entrega", 54, Chr(46)) _
                                           & objSTR.PadL(_oData.DToC(_oData.SToD(_strOrcamento.sDTA_ORCAMENTO).AddDays(_strOrcamento.iNRO_DIAS_ENTREGA)), 10, Chr(32)))
                    End If
                    sTicket.AppendLine(objSTR.PadC(String.Empty, 110, Chr(45)))
                    sTicket.AppendLine()
                End If

                sLoc = "Cliente"


                ' This second customer block always uses RAZAO_SOCIAL, whatever the "Cliente
                ' Razao" setting. Each address or phone line appears only when its column is
                ' non-empty.
                If Not TorneRia.Publica.oCliDataRow Is Nothing Then

                    sTicket.AppendLine((TorneRia.Publica.oCliDataRow("COD_CLIENTE").ToString() & " - " & TorneRia.Publica.oCliDataRow("RAZAO_SOCIAL").ToString()))

                    If TorneRia.Publica.oCliDataRow("MUNICIPIO").ToString() <> String.Empty Then
                        sTicket.AppendLine(objSTR.PadR("Cidade", 15, Chr(46)) & ":  " & TorneRia.Publica.oCliDataRow("MUNICIPIO").ToString())
                    End If

                    If TorneRia.Publica.oCliDataRow("NOME_LOGRADOURO").ToString() <> String.Empty Then
                        ' The house number is added after ", " only when present, so a street with
                        ' no number prints just the street name.
                        sTicket.AppendLine(objSTR.PadR("Rua", 15, Chr(46)) & ":  " _
                                           & TorneRia.Publica.oCliDataRow("NOME_LOGRADOURO").ToString() _
                                           & IIf(TorneRia.Publica.oCliDataRow("NRO_IMOVEL").ToString() <> String.Empty, ", " & TorneRia.Publica.oCliDataRow("NRO_IMOVEL").ToString(), String.Empty))
                    End If

                    If TorneRia.Publica.oCliDataRow("COMPLEMENTO").ToString() <> String.Empty Then
                        sTicket.AppendLine(objSTR.PadR("Complemento", 15, Chr(46)) & ":  " & TorneRia.Publica.oCliDataRow("COMPLEMENTO").ToString())
                    End If
                    If TorneRia.Publica.oCliDataRow("BAIRRO").ToString() <> String.Empty Then
                        sTicket.AppendLine(objSTR.PadR("Bairro", 15, Chr(46)) & ":  " & TorneRia.Publica.oCliDataRow("BAIRRO").ToString())
                    End If
                    ' The DDD prefix "(xx) " is added only when present. sFoneEmp is then reused
                    ' for the mobile number, which replaces it rather than being appended to it.
                    If TorneRia.Publica.oCliDataRow("NRO_FONE").ToString() <> String.Empty Then
                        If TorneRia.Publica.oCliDataRow("NRO_DDD").ToString() <> String.Empty Then
                            sFoneEmp = "(" & TorneRia.Publica.oCliDataRow("NRO_DDD").ToString() & ") "
                        End If
                        sFoneEmp &= TorneRia.Publica.oCliDataRow("NRO_FONE").ToString()
                        sTicket.AppendLine(objSTR.PadR("Telefone", 15, Chr(46)) & ":  " & sFoneEmp)
                    End If
                    If TorneRia.Publica.oCliDataRow("NRO_CELULAR").ToString() <> String.Empty Then
                        sFoneEmp = TorneRia.Publica.oCliDataRow("NRO_CELULAR").ToString()
                        sTicket.AppendLine(objSTR.PadR("Celular", 15, Chr(46)) & ":  " & sFoneEmp)
                    End If

                End If

                sTicket.AppendLine()
                ' The order date is right-aligned across the full 110 columns, followed by the
                ' centred line forbidding authentication.
                sTicket.AppendLine(objSTR.PadL(_oData.SToC(.sDTA_ORCAMENTO), 110, Chr(32)))
                sTicket.AppendLine(objSTR.PadC("E vedada a autenticacao deste documento.", 110, Chr(32)))
                sLoc = "Referencia"
                ' Reference text comes from the order when it is set; otherwise the delivery
                ' structure's reference is used. Only one of the two ever prints.
                If .sDSC_REFERENCIA IsNot Nothing Then
                    sTicket.AppendLine()

                    sTicket.AppendLine(String.Concat("Referência:"))

                    ' Text up to 80 characters prints on one line padded to 81. Longer text is
                    ' split into 80-character chunks. For example, a trimmed length of 170 gives
                    ' iB = 2 and iL = 10, so two full lines and one 10-character line.
                    If .sDSC_REFERENCIA.ToString().Trim().Length <= 80 Then
                        sTicket.AppendLine( _
                            objSTR.PadR(.sDSC_REFERENCIA, 81, Chr(32)))
                    Else
                        ' The lengths are measured on the trimmed text, but Substring cuts the
                        ' original value from index 0, so any leading spaces stay in the first
                        ' chunk.
                        iL = .sDSC_REFERENCIA.ToString().Trim().Length Mod 80
                        iB = .sDSC_REFERENCIA.ToString().Trim().Length \ 80
                        For iA = 0 To iB - 1
                            sTicket.AppendLine(
                            objSTR.PadR(.sDSC_REFERENCIA.Substring(iA * 80, 80), 81, Chr(32)))
                        Next
                        If iL > 0 Then
                            sTicket.AppendLine(
                            objSTR.PadR(.sDSC_REFERENCIA.Substring(iB * 80, iL), 81, Chr(32)))
                        End If
                    End If
                ElseIf _strEntrega.sDSC_REFERENCIA IsNot Nothing Then
                    sTicket.AppendLine()

                    sTicket.AppendLine(String.Concat("Referência:"))

                    If _strEntrega.sDSC_REFERENCIA.ToString().Trim().Length <= 80 Then
                        sTicket.AppendLine( _
                        objSTR.PadR(_strEntrega.sDSC_REFERENCIA, 81, Chr(32)))
                    Else
                        iL = _strEntrega.sDSC_REFERENCIA.ToString().Trim().Length Mod 80
                        iB = _strEntrega.sDSC_REFERENCIA.ToString().Trim().Length \ 80
                        For iA = 0 To iB - 1
                            sTicket.AppendLine( _
                            objSTR.PadR(_strEntrega.sDSC_REFERENCIA.Substring(iA * 80, 80), 81, Chr(32)))
                        Next
                        If iL > 0 Then
                            sTicket.AppendLine( _
                            objSTR.PadR(_strEntrega.sDSC_REFERENCIA.Substring(iB * 80, iL), 81, Chr(32)))
                        End If
                    End If
                End If

                sLoc = "Observacao"
                If _strOrcamento.sDSC_OBSERVACAO IsNot Nothing Then
                    sTicket.AppendLine()
                    sTicket.AppendLine(String.Concat("Observação:"))
                    ' Observations wrap at 105 characters, each line padded to 106. For example, a
                    ' trimmed length of 230 gives iB = 2 and iL = 20, so two 105-character lines
                    ' and one 20-character line.
                    If _strOrcamento.sDSC_OBSERVACAO.ToString().Trim().Length <= 105 Then
                        sTicket.AppendLine( _
                        objSTR.PadR(_strOrcamento.sDSC_OBSERVACAO, 106, Chr(32)))
                    Else
                        iL = _strOrcamento.sDSC_OBSERVACAO.ToString().Trim().Length Mod 105
                        iB = _strOrcamento.sDSC_OBSERVACAO.ToString().Trim().Length \ 105
                        For iA = 0 To iB - 1
                            sTicket.AppendLine( _
                            objSTR.PadR(_strOrcamento.sDSC_OBSERVACAO.Substring(iA * 105, 105), 106, Chr(32)))
                        Next
                        If iL > 0 Then
                            sTicket.AppendLine( _
                            objSTR.PadR(_strOrcamento.sDSC_OBSERVACAO.Substring(iB * 105, iL), 106, Chr(32)))
                        End If
                    End If
                End If
            End With
            sLoc = "Alimenta Ticket"
            ' The function result is set only here, after every section has been appended without
            ' error.
            AlimentaArquivoOrcamento110 = sTicket.ToString()
        Catch ex As Exception
            ' Only the original message is carried into the new exception, after the section name
            ' and a CR LF; the original exception is not attached as its inner exception.
            Throw New Exception("Erro AlimentaArquivoOrcamento110 (" & sLoc & ")" & Chr(13) & Chr(10) & ex.Message)
        End Try
    End Function

#End Region

#End Region

End Class
