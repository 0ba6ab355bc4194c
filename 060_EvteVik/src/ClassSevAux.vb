' Builds a cash-register summary report and manages button layout on forms. DadosCaixa runs three
' concatenated queries into one DataSet and fills in, for each product-line row of table 1, net
' sale and item counts plus two averages taken from tables 2 to 5. RelDadosCaixa then renders
' tables 0, 1, 6 and 7 of that same DataSet as fixed-width text inside an HTML page written to
' disk, so it must run after DadosCaixa has filled and computed the DataSet. IniciarTelaPadrao
' collects a form's buttons whose names contain "redim", sorts them by TabIndex and sets anchors;
' FormResize then lays that list out as a grid within a width limit, and Tela shows or hides a
' form.
Imports Auxiliares.Publicas
Imports Almevik

Public Class ClassSevAux

    ''' <summary>
    ''' Same shape as the list IniciarTelaPadrao produces and FormResize consumes; being Shared, a
    ''' single list exists for the whole process rather than one per form.
    ''' </summary>
    Public Shared _lstButtons As List(Of Button)


    ''' <summary>
    ''' Returns True only when the read succeeds and yields at least one table, even if table 1 is
    ''' empty; otherwise False. CommandText on the caller's command is replaced, and any failure is
    ''' rethrown as a new exception that keeps only the message.
    ''' </summary>
    Public Shared Function DadosCaixa(ByRef oComando As Conexao.GenericCommand, ByRef dsReport As DataSet, sDtInicio As String, sDtFinal As String, bKit As Boolean) As Boolean

        Dim Sql As New Conexao.ADOSeven.GenericSql
        Dim rows() As DataRow

        Try

            DadosCaixa = False

            ' The three query texts run as one batch, so their result sets arrive as consecutive
            ' tables; the code below expects tables 1 to 5 in that order.
            oComando.CommandText = ClassComando.DadosCaixa(ProPublicas.sCodLoja, sDtInicio, sDtFinal, bKit)
            oComando.CommandText += ClassComando.ProdutosVda(sDtInicio, sDtFinal, bKit)
            oComando.CommandText += ClassComando.ProdutoCanc(sDtInicio, sDtFinal)

            If Sql.GenericReadSql(dsReport, oComando, "Dados_Caixa", Nothing, True) Then

                If dsReport.Tables.Count > 0 Then

                    ' Once table 1 has rows, tables 2 to 5 are indexed directly, so the batch must
                    ' return at least six tables or the lookup throws.
                    If dsReport.Tables(1).Rows.Count > 0 Then

                        For i As Integer = 0 To dsReport.Tables(1).Rows.Count - 1
                            With dsReport.Tables(1).Rows(i)
                                ' When table 2 is empty, QTD_VENDA keeps the value the query gave
                                ' table 1, and table 3 is not consulted.
                                If dsReport.Tables(2).Rows.Count > 0 Then
                                    ' Matches by product-line code quoted as a string literal;
                                    ' only the first matching row is used.
                                    rows = dsReport.Tables(2).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")
                                    Dim rowsDev As DataRow() = dsReport.Tables(3).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")
                                    If Not rows Is Nothing AndAlso rows.Length > 0 Then
                                        ' Example: table 2 gives 10 for the line and table 3 gives
                                        ' 2, so QTD_VENDA becomes 10 - 2 = 8; with no table 2
                                        ' match it starts at 0 and can go negative (0 - 2 = -2).
                                        .Item("QTD_VENDA") = rows(0)("QTD_VENDA")
                                    Else
                                        .Item("QTD_VENDA") = 0
                                    End If
                                    If Not rowsDev Is Nothing AndAlso rowsDev.Length > 0 Then
                                        .Item("QTD_VENDA") -= rowsDev(0)("QTD_VENDA")
                                    End If
                                End If

                                ' Same subtract-the-second-table pattern as above, using tables 4
                                ' and 5 and the QTD_ITENS column.
                                If dsReport.Tables(4).Rows.Count > 0 Then
                                    rows = dsReport.Tables(4).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")
                                    Dim rowsDev As DataRow() = dsReport.Tables(5).Select("COD_LINHA_PRODUTO = '" & .Item("COD_LINHA_PRODUTO") & "'")
                                    If Not rows Is Nothing AndAlso rows.Length > 0 Then
                                        .Item("QTD_ITENS_VENDA") = rows(0)("QTD_ITENS")
                                    Else
                                        .Item("QTD_ITENS_VENDA") = 0
                                    End If
                                    If Not rowsDev Is Nothing AndAlso rowsDev.Length > 0 Then
                                        .Item("QTD_ITENS_VENDA") -= rowsDev(0)("QTD_ITENS")
                                    End If
                                End If

                                ' Ratio of net value to sale count, e.g. VLR_LIQUIDO 400 /
                                ' QTD_VENDA 8 = 50; a zero count yields 0 instead of a division
                                ' error.
                                If .Item("QTD_VENDA") <> 0 Then
                                    .Item("QTD_MEDIA_VENDA") = .Item("VLR_LIQUIDO") / .Item("QTD_VENDA")
                                Else
                                    .Item("QTD_MEDIA_VENDA") = 0
                                End If

                                ' Net value per item, e.g. 400 / 20 items = 20, with the same zero
                                ' guard.
                                If .Item("QTD_ITENS_VENDA") <> 0 Then
                                    .Item("QTD_MEDIA_ITENS") = .Item("VLR_LIQUIDO") / .Item("QTD_ITENS_VENDA")
                                Else
                                    .Item("QTD_MEDIA_ITENS") = 0
                                End If
                            End With
                        Next

                    End If

                    DadosCaixa = True

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro DadosCaixa" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Assembles the whole page in a StringBuilder and writes the file only at the end, so nothing
    ''' is written if a section throws. Returns False when the DataSet has no tables, True once the
    ''' file is written.
    ''' </summary>
    Public Shared Function RelDadosCaixa(sCaminho As String, dsReport As DataSet) As Boolean

        Dim wArquivo As IO.StreamWriter = Nothing
        Dim relatorio As New Text.StringBuilder
        Dim sNomOperacao As String = String.Empty
        Dim SubTotal As Decimal
        Dim Total As Decimal

        Dim QtdTotVenda As Decimal
        Dim QtdTotItens As Decimal
        Dim QtdTotGeral As Decimal

        Try

            RelDadosCaixa = False

            If dsReport.Tables.Count > 0 Then

                ' Content sits inside a pre block with Courier so the space-padded 80-character
                ' columns line up.
                relatorio.AppendLine("<!-- saved from url=(0022)http://internet.e-mail -->")
                relatorio.AppendLine("<HTML>")
                relatorio.AppendLine("<HEAD>")
                relatorio.AppendLine("<TITLE>DADOS CAIXA</TITLE>")
                ' The file is written with Encoding.Default, so this declared charset matches only
                ' where the system code page agrees with it.
                relatorio.AppendLine("<meta http-equiv=""Content-Type"" content=""text/html;charset=iso-8859-1"">")
                relatorio.AppendLine("</HEAD>")
                relatorio.AppendLine("<pre><font face=Courier New>")

                relatorio.AppendLine(objSTR.PadC("Ralatório Dados Caixa - " & drEmpresa.Item("DSC_LOJA"), 80, " "))
                relatorio.AppendLine("")

                relatorio.AppendLine(objSTR.PadR("-", 80, "-"))


                '-----------------
                'RETIRADAS E REFORÇO
                '-----------------

                If dsReport.Tables(0).Rows.Count > 0 Then

                    ' Control-break grouping on DSC_OPERACAO: a new header prints whenever the
                    ' operation changes, so rows must arrive ordered by operation or one operation
                    ' gets several headers.
                    For i1 As Integer = 0 To dsReport.Tables(0).Rows.Count - 1
                        With dsReport.Tables(0).Rows(i1)

                            If sNomOperacao <> .Item("DSC_OPERACAO").ToString Then

                                sNomOperacao = .Item("DSC_OPERACAO").ToString

                                ' A subtotal line is printed only when nonzero, so a group summing
                                ' to 0 has none; Total keeps accumulating across every group.
                                If SubTotal <> 0 Then
                                    relatorio.AppendLine(objSTR.PadR("SubTotal", 56, " ") & objSTR.PadL(objAUX.FormatDec(CStr(SubTotal), 2, True), 14, " "))
                                    relatorio.AppendLine("")
                                    SubTotal = 0
                                End If

                                relatorio.AppendLine(objSTR.PadC(sNomOperacao.ToString, 80, " "))
                                relatorio.AppendLine(objSTR.PadR("-", 80, "-"))
                                ' Columns are 5 + 1 + 49 + 1 + 14 = 70 characters; the 56-wide
                                ' "SubTotal" label plus a 14-wide value lines up with the value
                                ' column.
                                relatorio.AppendLine(objSTR.PadR(.Item("COD_CAIXA"), 5, " ") & Space(1) &
                                                     objSTR.PadR(.Item("DSC_MOVCAIXA"), 49, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(CStr(.Item("VLR_CAIXA")), 2, True), 14, " ")
                                                     )
                                SubTotal += .Item("VLR_CAIXA")
                                Total += .Item("VLR_CAIXA")

                            Else

                                relatorio.AppendLine(objSTR.PadR(.Item("COD_CAIXA"), 5, " ") & Space(1) &
                                                     objSTR.PadR(.Item("DSC_MOVCAIXA"), 49, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(CStr(.Item("VLR_CAIXA")), 2, True), 14, " ")
                                                     )
                                SubTotal += .Item("VLR_CAIXA")
                                Total += .Item("VLR_CAIXA")

                            End If

                        End With

                        ' The last row has no following change of operation, so the final group's
                        ' subtotal is flushed here.
                        If i1 = dsReport.Tables(0).Rows.Count - 1 Then
                            If SubTotal <> 0 Then
                                relatorio.AppendLine(objSTR.PadR("SubTotal", 56, " ") & objSTR.PadL(objAUX.FormatDec(CStr(SubTotal), 2, True), 14, " "))
                                relatorio.AppendLine("")
                                SubTotal = 0
                            End If
                        End If

                    Next

                    relatorio.AppendLine(objSTR.PadR("Total", 56, " ") & objSTR.PadL(objAUX.FormatDec(CStr(Total), 2, True), 14, " "))
                    relatorio.AppendLine("")

                    relatorio.AppendLine("")
                    relatorio.AppendLine(objSTR.PadR("_", 80, "_"))
                    relatorio.AppendLine("")
                    relatorio.AppendLine("")

                End If

                '----------------
                'VENDAS
                '----------------

                If dsReport.Tables(1).Rows.Count > 0 Then
                    ' Header widths mirror the row layout: 17+1, 10+1, 10+1, 9+1, 9+1, 8+1, 10+1
                    ' sum to exactly 80.
                    relatorio.AppendLine("Linha             Liquido    Vendas      Média      Itens     Média  Itens/Venda")
                    relatorio.AppendLine("                    (A)       (B)        (A/B)       (C)      (A/C)     (C/B)   ")
                    relatorio.AppendLine(objSTR.PadR("-", 80, "-"))

                    For i1 As Integer = 0 To dsReport.Tables(1).Rows.Count - 1
                        With dsReport.Tables(1).Rows(i1)
                            ' The last column, items per sale (C/B), is computed here and not
                            ' stored; e.g. 20 items / 8 sales = 2.5, or 0 when there are no sales.
                            relatorio.AppendLine(objSTR.PadR(.Item("DSC_LINHA_PRODUTO"), 17, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(.Item("VLR_LIQUIDO")), ProPublicas.iCasasVlr, True), 10, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(.Item("QTD_VENDA")), ProPublicas.iCasasQtd, True), 10, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(.Item("QTD_MEDIA_VENDA")), 2, True), 9, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(.Item("QTD_ITENS_VENDA")), ProPublicas.iCasasQtd, True), 9, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(.Item("QTD_MEDIA_ITENS")), 2, True), 8, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(If(.Item("QTD_VENDA") <> 0, .Item("QTD_ITENS_VENDA") / .Item("QTD_VENDA"), 0)), 2, True), 10, " ") & Space(1))
                            ' Despite the names, QtdTotVenda sums net value, QtdTotItens sums sale
                            ' counts and QtdTotGeral sums item counts.
                            QtdTotVenda += .Item("VLR_LIQUIDO")
                            QtdTotItens += .Item("QTD_VENDA")
                            QtdTotGeral += .Item("QTD_ITENS_VENDA")
                        End With

                    Next
                    relatorio.AppendLine("")
                    ' Total ratios come from the summed columns rather than averaging each row's
                    ' ratios: lines of 400/8 and 100/2 give 500/10 = 50.
                    relatorio.AppendLine(objSTR.PadR("Total", 17, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(QtdTotVenda), ProPublicas.iCasasVlr, True), 10, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(QtdTotItens), ProPublicas.iCasasQtd, True), 10, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(If(QtdTotItens <> 0, QtdTotVenda / QtdTotItens, 0)), 2, True), 9, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(QtdTotGeral), ProPublicas.iCasasQtd, True), 9, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(If(QtdTotGeral <> 0, QtdTotVenda / QtdTotGeral, 0)), 2, True), 8, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(If(QtdTotItens <> 0, QtdTotGeral / QtdTotItens, 0)), 2, True), 10, " ") & Space(1))

                    relatorio.AppendLine("")
                    relatorio.AppendLine("")
                    relatorio.AppendLine(objSTR.PadR("_", 80, "_"))
                    relatorio.AppendLine("")
                    relatorio.AppendLine("")

                End If

                '----------------
                'PRODUTOS VENDIDOS
                'Codigo         Descrição                         Qtde     Bruto Desconto  Liquido
                '----------------
                If dsReport.Tables.Count > 6 Then
                    ' Tables 6 and 7 are optional and only printed when the batch returned them.
                    If dsReport.Tables(6).Rows.Count > 0 Then

                        ' Totals are reused from the sales section, so they are reset; here
                        ' QtdTotVenda sums net value, QtdTotItens quantity and Total gross value.
                        QtdTotVenda = 0
                        QtdTotItens = 0
                        Total = 0

                        relatorio.AppendLine(objSTR.PadC("PRODUTOS VENDIDOS", 80, " "))
                        relatorio.AppendLine("Codigo         Descrição                         Qtde    Bruto Desconto  Liquido")
                        relatorio.AppendLine(objSTR.PadR("-", 80, "-"))

                        For i As Integer = 0 To dsReport.Tables(6).Rows.Count - 1
                            With dsReport.Tables(6).Rows(i)

                                relatorio.AppendLine(objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " ") & Space(1) &
                                                     objSTR.PadR(.Item("DSC_PRODUTO").ToString, 28, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO").ToString, ProPublicas.iCasasQtd, True), 9, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(.Item("VLR_BRUTO").ToString, ProPublicas.iCasasVlr, True), 8, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(.Item("VLR_DESC_TOTAL").ToString, ProPublicas.iCasasVlr, True), 8, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(.Item("VLR_LIQUIDO").ToString, ProPublicas.iCasasVlr, True), 8, " ")
                                                     )

                                QtdTotVenda += .Item("VLR_LIQUIDO")
                                QtdTotItens += .Item("QTD_PEDIDO")
                                Total += .Item("VLR_BRUTO")

                            End With
                        Next

                        relatorio.AppendLine("")
                        ' "Total" plus 39 spaces is 44 wide, matching code 14 + 1 + description 28
                        ' + 1; Space(10) then skips separator, the 8-wide discount column and
                        ' separator, because the discount is not totaled.
                        relatorio.AppendLine("Total" & Space(39) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(QtdTotItens), ProPublicas.iCasasQtd, True), 9, " ") & Space(1) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(Total), ProPublicas.iCasasVlr, True), 8, " ") & Space(10) &
                                             objSTR.PadL(objAUX.FormatDec(CStr(QtdTotVenda), ProPublicas.iCasasVlr, True), 8, " ")
                                             )

                        relatorio.AppendLine("")
                        relatorio.AppendLine("")
                        relatorio.AppendLine(objSTR.PadR("_", 80, "_"))
                        relatorio.AppendLine("")
                        relatorio.AppendLine("")

                    End If
                End If

                If dsReport.Tables.Count > 7 Then
                    If dsReport.Tables(7).Rows.Count > 0 Then

                        QtdTotVenda = 0
                        QtdTotItens = 0
                        Total = 0

                        relatorio.AppendLine(objSTR.PadC("PRODUTOS CANCELADOS", 80, " "))
                        relatorio.AppendLine("Codigo         Descrição                        Qtde   Valor   Venda Vend. Caixa")
                        relatorio.AppendLine(objSTR.PadR("-", 80, "-"))

                        ' Each line shows the cancelled value as QTD_PEDIDO × VLR_ITEM, e.g. 2 ×
                        ' 3.50 = 7.00; this section prints no total line.
                        For i As Integer = 0 To dsReport.Tables(7).Rows.Count - 1
                            With dsReport.Tables(7).Rows(i)

                                relatorio.AppendLine(objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " ") & Space(1) &
                                                     objSTR.PadR(.Item("DSC_PRODUTO").ToString, 29, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO").ToString, ProPublicas.iCasasQtd, True), 7, " ") & Space(1) &
                                                     objSTR.PadL(objAUX.FormatDec(CStr(.Item("QTD_PEDIDO") * .Item("VLR_ITEM")), ProPublicas.iCasasVlr, True), 7, " ") & Space(1) &
                                                     objSTR.PadL(CStr(.Item("NRO_VENDA")), 7, " ") & Space(1) &
                                                     objSTR.PadL(.Item("COD_VENDEDOR").ToString, 5, " ") & Space(1) &
                                                     objSTR.PadL(.Item("COD_CAIXA").ToString, 5, " ")
                                                     )

                            End With
                        Next

                        relatorio.AppendLine("")

                    End If
                End If

                If relatorio.ToString <> String.Empty Then

                    relatorio.AppendLine("</font></pre>")
                    relatorio.AppendLine("</HTML>")

                    ' FileMode.Create overwrites any existing file at sCaminho.
                    wArquivo = New IO.StreamWriter(New IO.FileStream(sCaminho, IO.FileMode.Create), System.Text.Encoding.Default)
                    wArquivo.WriteLine(relatorio.ToString())
                    wArquivo.Close()
                    wArquivo.Dispose()

                    RelDadosCaixa = True

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro RelDadosCaixa" & vbCrLf & ex.Message)
        Finally
            ' Releases the file handle when writing throws partway; closing an already closed
            ' StreamWriter again has no effect.
            If Not wArquivo Is Nothing Then
                wArquivo.Close()
                wArquivo.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Arranges buttons in a grid: the first row starts at the first button's position and fills
    ''' left to right until a button would pass iLimite - iSpaceX; remaining buttons wrap into rows
    ''' below, each under the button one row-length earlier.
    ''' </summary>
    Public Shared Sub FormResize(lstButtons As List(Of Button), iLimite As Integer, iSpaceX As Integer, iSpaceY As Integer)

        Dim wButton As Button
        Dim x As Integer
        Dim y As Integer
        Dim yTop As Integer
        Dim xTop As Integer
        'iLimite é o limite máximo para o formulário imprimir as colunas
        Try

            ' A null list or negative limit leaves the layout unchanged; an empty list simply
            ' skips both loops.
            If lstButtons Is Nothing OrElse iLimite < 0 Then Exit Sub

            Dim iQtdOk As Integer = 0

            x = iLimite - iSpaceX

            For i As Integer = 0 To lstButtons.Count - 1

                wButton = lstButtons(i)

                If i = 0 Then

                    ' yTop takes the X coordinate and xTop the Y coordinate, so the first row
                    ' keeps the first button's vertical position and starts from its horizontal
                    ' one.
                    yTop = lstButtons(0).Location.X
                    xTop = lstButtons(0).Location.Y
                    y = yTop

                Else
                    ' Each following button starts iSpaceX past the previous button's right edge.
                    y = lstButtons(i - 1).Right + iSpaceX
                End If

                ' Example: iLimite 500 and iSpaceX 10 give x = 490; 100-wide buttons starting at
                ' 10 land at 10, 120, 230 and 340, and the fifth at 450 would end at 550 > 490, so
                ' iQtdOk = 4.
                If y + wButton.Width > x Then Exit For

                wButton.Location = New System.Drawing.Point(y, xTop)

                iQtdOk += 1

            Next

            ' If not even the first button fits, the wrapping pass is skipped and only nothing has
            ' moved.
            If iQtdOk = 0 Then Exit Sub

            For i As Integer = iQtdOk To lstButtons.Count - 1

                wButton = lstButtons(i)

                ' At the start of each wrapped row the new top is the bottom of the button
                ' directly above that row's first slot; with 4 per row, button 4 sits below button
                ' 0 and buttons 5 to 7 share its top.
                If i Mod iQtdOk = 0 Then
                    yTop = lstButtons(i - iQtdOk).Top + lstButtons(i - iQtdOk).Height
                End If

                ' Keeps the column alignment by copying the horizontal position of the button one
                ' row above.
                y = lstButtons(i - iQtdOk).Location.X

                wButton.Location = New System.Drawing.Point(y, yTop + iSpaceY)

            Next

        Catch ex As Exception
            Throw New Exception("Erro FormResize" & vbCrLf & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Scans only the form's direct child controls, and Select Case on GetType matches exact types
    ''' only, so nested or subclassed buttons are not picked up.
    ''' </summary>
    Public Shared Sub IniciarTelaPadrao(wMe As Form, ByRef lstButtons As List(Of Button))

        ' Reset first so the caller gets Nothing when the form has no button whose name contains
        ' "redim".
        lstButtons = Nothing

        For Each ctl As Control In wMe.Controls
            Select Case ctl.GetType
                Case GetType(Button)
                    If ctl.Name.IndexOf("redim", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                        If lstButtons Is Nothing Then lstButtons = New List(Of Button)
                        lstButtons.Add(ctl)
                        ' Top|Left anchoring keeps these buttons from being moved by the form's
                        ' own anchoring, so positions set by FormResize stay as placed.
                        ctl.Anchor = (AnchorStyles.Top Or AnchorStyles.Left)
                    ElseIf ctl.Name.IndexOf("f9", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                        ' Buttons whose name contains "f9" stay pinned to the bottom-right corner
                        ' when the form resizes.
                        ctl.Anchor = (AnchorStyles.Bottom Or AnchorStyles.Right)
                    End If

                Case GetType(Label)
                    If ctl.Name.IndexOf("versao", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                        ' A label whose name contains "versao" stays pinned to the bottom-left
                        ' corner.
                        ctl.Anchor = (AnchorStyles.Bottom Or AnchorStyles.Left)
                    End If
            End Select
        Next

        ' TabIndex order becomes the left-to-right, row-by-row order FormResize uses.
        If lstButtons IsNot Nothing Then lstButtons = lstButtons.OrderBy(Function(x) x.TabIndex).ToList

    End Sub

    ''' <summary>
    ''' Returns True when the show or hide completes; any exception is rethrown to the caller.
    ''' </summary>
    Public Shared Function Tela(bHide As Boolean, ByRef frmTela As Form) As Boolean

        Try
            Tela = False

            If bHide Then
                frmTela.Hide()
            Else
                ' Showing makes the form visible, passes its handle to objAUX.WinTop000 and
                ' restores it from a minimized or maximized state.
                frmTela.Visible = True
                objAUX.WinTop000(CInt(frmTela.Handle))
                frmTela.WindowState = FormWindowState.Normal
                frmTela.StartPosition = FormStartPosition.CenterScreen
            End If

            Tela = True

        Catch ex As Exception
            Tela = False
            Throw ex
        End Try

    End Function

End Class
