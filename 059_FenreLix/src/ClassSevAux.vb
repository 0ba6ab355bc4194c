' Builds a cash-register report and arranges standard form layouts. DadosCaixa runs one batched
' query into a DataSet and fills per-product-line sale counts and averages in table 1 from tables
' 2 to 5. RelDadosCaixa then renders that DataSet, plus optional tables 6 and 7, into a
' fixed-width HTML file, so the same DataSet needs to pass through DadosCaixa first.
' IniciarTelaPadrao collects a form's buttons in TabIndex order, and FormResize takes that list
' and wraps the buttons into rows. Every member is Shared, so the two shared fields are the only
' state kept between calls.
Imports System.Text
Imports System.IO
Imports Almevik
Imports Auxiliares.Publicas

Public Class ClassSevAux

#Region "Declaracoes"
    Public Shared _lstButtons As List(Of Button)
    ''' <summary>
    ''' Shared date helper; RelDadosCaixa calls its SToC on both period strings to build the report
    ''' header.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data
#End Region

    ''' <summary>
    ''' Concatenates three command texts into one batch so that a single read fills dsReport. The
    ''' code then expects table 1 to hold one row per product line, tables 2 and 3 to hold sale and
    ''' cancelled-sale counts, and tables 4 and 5 to hold item counts, all keyed by
    ''' COD_LINHA_PRODUTO. Returns True only when the read succeeds and yields at least one table.
    ''' Any error is rethrown as a new Exception that carries only the original message.
    ''' </summary>
    Public Shared Function DadosCaixa(ByRef oComando As Conexao.GenericCommand, ByRef dsReport As DataSet, sDtInicio As String, sDtFinal As String, bKit As Boolean) As Boolean

        Dim _oSql As New Conexao.ADOSeven.GenericSql

        Dim foundRows_1() As DataRow
        Dim foundRows_2() As DataRow

        Try
            DadosCaixa = False
            ' The store code comes from ProPublicas; bKit goes to the first two builders but not
            ' to the cancellation one.
            oComando.CommandText = ClassComando.DadosCaixa(ProPublicas.sCodLoja, sDtInicio, sDtFinal, bKit)
            oComando.CommandText += ClassComando.ProdutosVda(sDtInicio, sDtFinal, bKit)
            oComando.CommandText += ClassComando.ProdutoCanc(sDtInicio, sDtFinal)
            If _oSql.GenericReadSql(dsReport, oComando, "Dados_Caixa") Then
                If dsReport.Tables.Count > 0 Then
                    If dsReport.Tables(1).Rows.Count > 0 Then
                        For i As Integer = 0 To dsReport.Tables(1).Rows.Count - 1
                            Dim dr As DataRow = dsReport.Tables(1).Rows(i)
                            ' When table 2 is empty, the row keeps the QTD_VENDA the query
                            ' returned, and the averages below use that value.
                            If dsReport.Tables(2).Rows.Count > 0 Then
                                ' Only the first matching row is used; the product-line code is
                                ' embedded in the filter as a quoted string literal.
                                foundRows_1 = dsReport.Tables(2).Select("COD_LINHA_PRODUTO = '" & dr("COD_LINHA_PRODUTO") & "'")
                                foundRows_2 = dsReport.Tables(3).Select("COD_LINHA_PRODUTO = '" & dr("COD_LINHA_PRODUTO") & "'")
                                If foundRows_1 IsNot Nothing Then
                                    If foundRows_1.Length > 0 Then
                                        dr("QTD_VENDA") = foundRows_1(0)("QTD_VENDA")
                                    Else
                                        dr("QTD_VENDA") = 0
                                    End If
                                    If foundRows_2 IsNot Nothing Then
                                        If foundRows_2.Length > 0 Then
                                            ' Net sales are sold minus cancelled: 12 in table 2
                                            ' and 2 in table 3 leave QTD_VENDA = 10.
                                            dr("QTD_VENDA") -= foundRows_2(0)("QTD_VENDA")
                                        End If
                                    End If
                                End If
                            End If
                            ' Same netting for item counts: table 4 minus table 5, read from their
                            ' QTD_ITENS column into QTD_ITENS_VENDA.
                            If dsReport.Tables(4).Rows.Count > 0 Then
                                foundRows_1 = dsReport.Tables(4).Select("COD_LINHA_PRODUTO = '" & dr("COD_LINHA_PRODUTO") & "'")
                                foundRows_2 = dsReport.Tables(5).Select("COD_LINHA_PRODUTO = '" & dr("COD_LINHA_PRODUTO") & "'")
                                If foundRows_1 IsNot Nothing Then
                                    If foundRows_1.Length > 0 Then
                                        dr("QTD_ITENS_VENDA") = foundRows_1(0)("QTD_ITENS")
                                    Else
                                        dr("QTD_ITENS_VENDA") = 0
                                    End If
                                    If foundRows_2 IsNot Nothing Then
                                        If foundRows_2.Length > 0 Then
                                            dr("QTD_ITENS_VENDA") -= foundRows_2(0)("QTD_ITENS")
                                        End If
                                    End If
                                End If
                            End If
                            ' Example: VLR_LIQUIDO 500 and QTD_VENDA 10 give QTD_MEDIA_VENDA 50; a
                            ' zero count stores 0 instead of dividing.
                            If dr("QTD_VENDA") <> 0 Then
                                dr("QTD_MEDIA_VENDA") = dr("VLR_LIQUIDO") / dr("QTD_VENDA")
                            Else
                                dr("QTD_MEDIA_VENDA") = 0
                            End If
                            If dr("QTD_ITENS_VENDA") <> 0 Then
                                dr("QTD_MEDIA_ITENS") = dr("VLR_LIQUIDO") / dr("QTD_ITENS_VENDA")
                            Else
                                dr("QTD_MEDIA_ITENS") = 0
                            End If
                        Next
                    End If
                    ' Also True when table 1 had no rows to fill.
                    DadosCaixa = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro DadosCaixa" & _
                                 vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Wraps the buttons into a grid. The first row starts at the first button's current position
    ''' and takes as many buttons as fit left of iLimite minus iSpaceX. Each later button goes below
    ''' the button iCol places before it, so the columns line up. List order decides placement,
    ''' which is why IniciarTelaPadrao sorts by TabIndex. A Nothing list leaves everything as it is.
    ''' </summary>
    Public Shared Sub FormResize(lstButtons As List(Of Button), iLimite As Integer, iSpaceX As Integer, iSpaceY As Integer)

        Dim rButton As Button
        Dim iX As Integer
        Dim iY As Integer
        Dim iMaxX As Integer
        Dim iCol As Integer = 0

        If lstButtons IsNot Nothing Then

            ' The right margin is the same size as the horizontal gap.
            iMaxX = iLimite - iSpaceX

            For i As Integer = 0 To lstButtons.Count - 1

                rButton = lstButtons(i)

                If i = 0 Then
                    iX = lstButtons(0).Location.X
                    iY = lstButtons(0).Location.Y
                Else
                    ' The previous button was already moved in this loop, so its Right reflects
                    ' its new position in the row.
                    iX = lstButtons(i - 1).Right + iSpaceX
                End If

                ' Example: width 100, first X 10, iSpaceX 10, iLimite 350 give iMaxX 340; X 10,
                ' 120 and 230 fit, X 340 would end at 440, so the row holds iCol = 3.
                If iX + rButton.Width > iMaxX Then
                    Exit For
                Else
                    rButton.Location = New Point(iX, iY)
                    iCol += 1
                End If
            Next

            Dim iAlt As Integer

            ' Starts at the first button that did not fit; the buttons placed in the first row are
            ' not revisited.
            For i As Integer = iCol To lstButtons.Count - 1

                rButton = lstButtons(i)

                ' If even the first button did not fit, iCol is 0 and no further button is moved.
                If iCol > 0 Then

                    ' Indices that are multiples of iCol start a new row, so iAlt is taken once
                    ' per row from the bottom of the button above and reused across the row; with
                    ' iCol 3, button 3 sets it and buttons 4 and 5 reuse it.
                    If (i Mod iCol = 0) Then
                        iAlt = lstButtons(i - iCol).Top + lstButtons(i - iCol).Height
                    End If
                    ' Takes the X of the button directly above, which keeps the columns aligned.
                    iX = lstButtons(i - iCol).Location.X
                    rButton.Location = New Point(iX, iAlt + iSpaceY)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Scans only the form's direct child controls, so controls inside panels or group boxes are
    ''' not seen. Buttons whose name contains "redim" (case-insensitive) are collected. Other
    ''' buttons containing "f9" are anchored bottom-right, and labels containing "versao"
    ''' bottom-left. lstButtons stays Nothing when no button matches, and FormResize accepts that.
    ''' </summary>
    Public Shared Sub IniciarTelaPadrao(ByVal wMe As Form, ByRef lstButtons As List(Of Button))

        lstButtons = Nothing
        For Each obj As Control In wMe.Controls
            ' Matches the exact runtime type, so a class derived from Button or Label falls
            ' through without changes.
            Select Case obj.GetType
                Case GetType(Button)
                    If obj.Name.IndexOf("redim", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                        If lstButtons Is Nothing Then
                            lstButtons = New List(Of Button)
                        End If
                        lstButtons.Add(obj)
                    ElseIf obj.Name.IndexOf("f9", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                        obj.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                    End If
                Case GetType(Label)
                    If obj.Name.IndexOf("versao", StringComparison.CurrentCultureIgnoreCase) <> -1 Then
                        obj.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                    End If
            End Select
        Next

        If lstButtons IsNot Nothing Then
            ' Sorting by TabIndex fixes the left-to-right, row-by-row order that FormResize
            ' follows.
            lstButtons = (From x In lstButtons Order By x.TabIndex).ToList
        End If

    End Sub

    ''' <summary>
    ''' Writes the report as text inside a pre block of an HTML file at sCaminho. The sections come
    ''' from table 0 (cash movements grouped by operation) and table 1 (product lines with counts
    ''' filled by DadosCaixa). When present, table 6 adds products sold and table 7 adds cancelled
    ''' products. Tables 0 and 1 are read whenever the DataSet has any table. Returns False and
    ''' writes nothing when there are no tables. Errors are rethrown with the method name prefixed.
    ''' </summary>
    Public Shared Function RelDadosCaixa(sCaminho As String, dsReport As DataSet, sDtInicio As String, sDtFinal As String) As Boolean

        ' Declared outside the Try so the Finally block can close it.
        Dim _sHtml As StreamWriter = Nothing
        Dim sBuilder As New StringBuilder
        ' Holds the operation of the current group; a row whose operation differs from it opens a
        ' new group.
        Dim sAux As String = New String("".ToCharArray())

        ' dMaster is reused: it is the group subtotal in the first section and the gross total in
        ' the products-sold section. It and the other accumulators are reset before each later
        ' section that reuses them.
        Dim dMaster As Decimal
        Dim dTotal As Decimal
        Dim dLinhaLiquido As Decimal
        Dim dLinhaVendas As Decimal
        Dim dLinhaMedia As Decimal
        Dim dLinhaItens As Decimal
        Dim dLinha As Decimal
        Dim dLinhaItensVenda As Decimal

        Try
            RelDadosCaixa = False
            If dsReport.Tables.Count > 0 Then

                sBuilder.AppendLine("<!-- saved from url=(0022)http://internet.e-mail -->")
                sBuilder.AppendLine("<HTML>")
                sBuilder.AppendLine("<HEAD>")
                sBuilder.AppendLine("<TITLE>DADOS CAIXA</TITLE>")
                sBuilder.AppendLine("<meta http-equiv=""Content-Type"" content=""text/html;charset=iso-8859-1"">")
                sBuilder.AppendLine("</HEAD>")
                sBuilder.AppendLine("<pre><font face=Courier New>")

                ' Every line is padded to the 80-column width all sections share; drEmpresa
                ' supplies the store name.
                sBuilder.AppendLine(objSTR.PadC("Relatório Dados Caixa - " & drEmpresa("DSC_LOJA"), 80, " "))
                sBuilder.AppendLine(Space(55) & _oData.SToC(sDtInicio) & " Até " & _oData.SToC(sDtFinal))
                sBuilder.AppendLine(objSTR.PadR("-", 80, "-"))

                If dsReport.Tables(0).Rows.Count > 0 Then
                    For i = 0 To dsReport.Tables(0).Rows.Count - 1

                        With dsReport.Tables(0).Rows(i)

                            ' Grouping assumes rows arrive ordered by DSC_OPERACAO. A change
                            ' closes the previous group with its subtotal and prints a new centred
                            ' heading.
                            If sAux <> .Item("DSC_OPERACAO").ToString Then
                                sAux = .Item("DSC_OPERACAO").ToString
                                ' A group whose values sum to zero prints no SubTotal line.
                                If dMaster <> 0 Then
                                    sBuilder.AppendLine(objSTR.PadR("SubTotal", 56, "") & objSTR.PadL(objAUX.FormatDec(dMaster, 2, True), 14, " "))
                                    sBuilder.AppendLine("")
                                    dMaster = 0
                                End If
                                sBuilder.AppendLine(objSTR.PadC(sAux, 80, " "))
                                sBuilder.AppendLine(objSTR.PadR("-", 80, "-"))

                                sBuilder.AppendLine(objSTR.PadR(.Item("COD_CAIXA"), 5, " ") &
                                                    Space(1) & objSTR.PadR(.Item("DSC_MOVCAIXA"), 49, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_CAIXA"), 2, True), 14, " "))

                                dMaster += .Item("VLR_CAIXA")
                                dTotal += .Item("VLR_CAIXA")
                            Else
                                sBuilder.AppendLine(objSTR.PadR(.Item("COD_CAIXA"), 5, " ") &
                                                    Space(1) & objSTR.PadR(.Item("DSC_MOVCAIXA"), 49, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_CAIXA"), 2, True), 14, " "))

                                dMaster += .Item("VLR_CAIXA")
                                dTotal += .Item("VLR_CAIXA")
                            End If

                            ' The last row has to close the final group itself, because no later
                            ' change of operation will.
                            If i = dsReport.Tables(0).Rows.Count - 1 Then
                                If dMaster <> 0 Then
                                    sBuilder.AppendLine(objSTR.PadR("SubTotal", 56, "") & objSTR.PadL(objAUX.FormatDec(dMaster, 2, True), 14, " "))
                                    sBuilder.AppendLine("")
                                    dMaster = 0
                                End If
                            End If

                        End With
                    Next

                    ' Grand total across every group in table 0.
                    sBuilder.AppendLine(objSTR.PadR("Total", 56, "") & objSTR.PadL(objAUX.FormatDec(dTotal, 2, True), 14, " "))

                    sBuilder.AppendLine("")
                    sBuilder.AppendLine("")
                    sBuilder.AppendLine(objSTR.PadR("_", 80, "_"))
                    sBuilder.AppendLine("")
                    sBuilder.AppendLine("")
                End If

                ' Column C prints QTD_PEDIDO, while A/C and C/B are computed from QTD_ITENS_VENDA,
                ' and A/B uses the average DadosCaixa stored.
                If dsReport.Tables(1).Rows.Count > 0 Then
                    sBuilder.AppendLine("Linha             Liquido    Vendas      Média      Itens     Média  Itens/Venda")
                    sBuilder.AppendLine("                    (A)       (B)        (A/B)       (C)      (A/C)     (C/B)   ")
                    sBuilder.AppendLine(objSTR.PadR("-", 80, "-"))
                    For i = 0 To dsReport.Tables(1).Rows.Count - 1

                        With dsReport.Tables(1).Rows(i)
                            ' Itens/Venda is computed here rather than stored, and shows 0 for a
                            ' line with no net sales.
                            sBuilder.AppendLine(objSTR.PadR(.Item("DSC_LINHA_PRODUTO"), 17, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_LIQUIDO"), ProPublicas.iCasasVlr, True), 10, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTD_VENDA"), ProPublicas.iCasasQtd, True), 10, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTD_MEDIA_VENDA"), 2, True), 9, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO"), ProPublicas.iCasasQtd, True), 9, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTD_MEDIA_ITENS"), 2, True), 8, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(If(.Item("QTD_VENDA") <> 0, .Item("QTD_ITENS_VENDA") / .Item("QTD_VENDA"), 0), 2, True), 10, " ") &
                                                Space(1))

                            ' In the total row, the Média columns are sums of the per-line
                            ' averages, while Itens/Venda is recomputed from the summed counts:
                            ' items 30 and 10 over sales 10 and 10 give 40 / 20 = 2.00.
                            dLinhaLiquido += .Item("VLR_LIQUIDO")
                            dLinhaVendas += .Item("QTD_VENDA")
                            dLinhaMedia += .Item("QTD_MEDIA_VENDA")
                            dLinhaItens += .Item("QTD_PEDIDO")
                            dLinha += .Item("QTD_MEDIA_ITENS")
                            dLinhaItensVenda += .Item("QTD_ITENS_VENDA")
                        End With
                    Next
                    sBuilder.AppendLine("")
                    sBuilder.AppendLine(objSTR.PadR("Total", 17, " ") & Space(1) & objSTR.PadL(objAUX.FormatDec(dLinhaLiquido, ProPublicas.iCasasVlr, True), 10, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(dLinhaVendas, ProPublicas.iCasasQtd, True), 10, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(dLinhaMedia, 2, True), 9, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(dLinhaItens, ProPublicas.iCasasQtd, True), 9, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(dLinha, 2, True), 8, " ") &
                                                Space(1) & objSTR.PadL(objAUX.FormatDec(If(dLinhaVendas <> 0, dLinhaItensVenda / dLinhaVendas, 0), 2, True), 10, " ") &
                                                Space(1))
                    sBuilder.AppendLine("")
                    sBuilder.AppendLine("")
                    sBuilder.AppendLine(objSTR.PadR("_", 80, "_"))
                    sBuilder.AppendLine("")
                    sBuilder.AppendLine("")
                End If

                ' Checking Count first avoids an index error when the batch returned fewer than
                ' seven or eight tables.
                If dsReport.Tables.Count > 6 Then
                    If dsReport.Tables(6).Rows.Count > 0 Then
                        dLinhaVendas = 0
                        dLinhaLiquido = 0
                        dMaster = 0
                        sBuilder.AppendLine(objSTR.PadC("PRODUTOS VENDIDOS", 80, " "))
                        sBuilder.AppendLine("Codigo         Descrição                         Qtde    Bruto Desconto  Liquido")
                        sBuilder.AppendLine(objSTR.PadR("-", 80, "-"))
                        For i = 0 To dsReport.Tables(6).Rows.Count - 1

                            With dsReport.Tables(6).Rows(i)
                                sBuilder.AppendLine(objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " ") &
                                                    Space(1) & objSTR.PadR(.Item("DSC_PRODUTO").ToString, 28, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO").ToString, ProPublicas.iCasasQtd, True), 9, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_BRUTO").ToString, ProPublicas.iCasasVlr, True), 8, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_DESC_TOTAL").ToString, ProPublicas.iCasasVlr, True), 8, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("VLR_LIQUIDO").ToString, ProPublicas.iCasasVlr, True), 8, " "))

                                dLinhaLiquido += .Item("VLR_LIQUIDO")
                                dLinhaVendas += .Item("QTD_PEDIDO")
                                dMaster += .Item("VLR_BRUTO")
                            End With
                        Next
                        sBuilder.AppendLine("")
                        ' The Desconto column stays blank in the total row, since Space(10) covers
                        ' its 8-character field plus both separators.
                        sBuilder.AppendLine("Total" & Space(39) & objSTR.PadL(objAUX.FormatDec(dLinhaVendas, ProPublicas.iCasasQtd, True), 9, " ") &
                                            Space(1) & objSTR.PadL(objAUX.FormatDec(dMaster, ProPublicas.iCasasVlr, True), 8, " ") &
                                                Space(10) & objSTR.PadL(objAUX.FormatDec(dLinhaLiquido, ProPublicas.iCasasVlr, True), 8, " "))

                        sBuilder.AppendLine("")
                        sBuilder.AppendLine("")
                        sBuilder.AppendLine(objSTR.PadR("_", 80, "_"))
                        sBuilder.AppendLine("")
                        sBuilder.AppendLine("")
                    End If
                End If

                If dsReport.Tables.Count > 7 Then
                    If dsReport.Tables(7).Rows.Count > 0 Then
                        dLinhaVendas = 0
                        dLinhaLiquido = 0
                        dMaster = 0
                        sBuilder.AppendLine(objSTR.PadC("PRODUTOS CANCELADOS", 80, " "))
                        sBuilder.AppendLine("Codigo         Descrição                        Qtde   Valor   Venda Vend. Caixa")
                        sBuilder.AppendLine(objSTR.PadR("-", 80, "-"))
                        For i = 0 To dsReport.Tables(7).Rows.Count - 1

                            With dsReport.Tables(7).Rows(i)
                                ' The value is quantity times unit price, computed per row; this
                                ' section prints no totals.
                                sBuilder.AppendLine(objSTR.PadR(.Item("COD_PRODUTO").ToString, 14, " ") &
                                                    Space(1) & objSTR.PadR(.Item("DSC_PRODUTO").ToString, 29, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO").ToString, ProPublicas.iCasasQtd, True), 7, " ") &
                                                    Space(1) & objSTR.PadL(objAUX.FormatDec(.Item("QTD_PEDIDO") * .Item("VLR_ITEM"), ProPublicas.iCasasVlr, True), 7, " ") &
                                                    Space(1) & objSTR.PadL(.Item("NRO_VENDA"), 7, " ") &
                                                    Space(1) & objSTR.PadL(.Item("COD_VENDEDOR").ToString, 5, " ") &
                                                    Space(1) & objSTR.PadL(.Item("COD_CAIXA").ToString, 5, " "))

                            End With
                        Next
                        sBuilder.AppendLine("")
                    End If
                End If

                ' The header was already appended, so this test passes whenever execution gets
                ' here.
                If sBuilder.ToString <> String.Empty Then
                    sBuilder.AppendLine("</font></pre>")
                    sBuilder.AppendLine("</HTML>")

                    ' FileMode.Create replaces any existing file, and the text is written in the
                    ' system default encoding.
                    _sHtml = New StreamWriter(New FileStream(sCaminho, FileMode.Create), System.Text.Encoding.Default)
                    _sHtml.WriteLine(sBuilder.ToString)
                    _sHtml.Close()
                    _sHtml.Dispose()
                    RelDadosCaixa = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro RelDadosCaixa" _
                                    & vbNewLine & ex.Message)
        Finally
            ' Closes the writer if an exception was raised after it was opened.
            If _sHtml IsNot Nothing Then
                _sHtml.Close()
                _sHtml.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Hides frmTela when bHide is True. Otherwise it makes the form visible, passes its handle to
    ''' objAUX.WinTop000 and maximizes it. Returns True when no exception occurs; on an exception
    ''' the result is set to False and the exception is rethrown.
    ''' </summary>
    Public Shared Function Tela(bHide As Boolean, ByRef frmTela As Form) As Boolean

        Try
            Tela = False
            If bHide Then
                frmTela.Hide()
            Else
                frmTela.Visible = True
                Call objAUX.WinTop000(frmTela.Handle)
                frmTela.WindowState = FormWindowState.Maximized
                frmTela.StartPosition = FormStartPosition.CenterScreen
            End If
            Tela = True
        Catch ex As Exception
            Tela = False
            Throw ex
        End Try

    End Function

End Class
