' Builds the SQL text for the sales and financial reports with codes PRA101 to PRA106 and PRA111.
' MontaStringSQL picks a base query by the report code in ttRelatorio(iCodigo) and appends
' consumer and date conditions that use named parameters. For PRA103 it also asks the user a
' question. It then narrows the query by the rows ticked in the grid and appends GROUP BY and
' ORDER BY from the report's sort option. It reads module state (oDepDepDataRow, oDepDataRow,
' dateDe, dateAte, ttRelatorio), so these must be set before the call, and it hands the finished
' text back through the ByRef sSQL.
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports ZenreRa
Imports Auxiliares
Imports Auxiliares.Funcoes
Imports ClassPrint
Imports System.Text.RegularExpressions.Regex

Partial Public Module Publicas

#Region "Tipos - Variáveis de classe"
    ''' <summary>
    ''' The function result is False on every path, so callers read the query from sSQL. For a
    ''' report code that is not listed in the first Select, sSQL keeps whatever the caller passed
    ''' in. The later steps run on that text only when it is non-empty and has no ORDER BY yet.
    ''' </summary>
    Private Function MontaStringSQL(ByVal iCodigo As Integer, ByRef sSQL As String,
                                    ByVal vendaDataGridView As DataGridView, ByRef oTela As IWin32Window) As Boolean

        MontaStringSQL = False
        Dim oMsg As New SMessages
        Dim iI As Integer = 0
        Dim aArray As New ArrayList
        ' Only the PRA103 dialog sets this flag. It later decides whether PRA103 is narrowed by
        ' the ticked grid rows (False) or left unnarrowed (True).
        Dim bApenasAbertas As Boolean = False

        Select Case ttRelatorio(iCodigo).sCodigo
            Case "PRA101", "PRA111"
                ' PRA101 and PRA111 share one base text and the same filters. They differ only in
                ' the sort clause chosen at the end. The @ names are placeholders that must be
                ' bound when the command runs.
                sSQL = ComandoTxt.Monta_String("PRA101")
                'tratamento se é filtrado por consumidor ou se é filtrado por cliente ou se está vindo de todos os consumidores
                If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    ' A filled consumer code in oDepDepDataRow wins and limits the query to that
                    ' single consumer. Only when that code is absent does oDepDataRow apply, and
                    ' it also takes the consumers linked to it in TB_CONSUMIDOR_SEC under the same
                    ' client. With neither code, no consumer condition is added.
                    sSQL &= "AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR) "
                ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    ' Example: consumer 7 of client 3 also brings the sales of every
                    ' COD_CONSUMIDOR whose TB_CONSUMIDOR_SEC row has cod_cliente 3 and
                    ' COD_CONSUMIDOR_relac 7.
                    sSQL &= "AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR OR TB_DADOS_VENDAS.Cod_CONSUMIDOR in (select COD_CONSUMIDOR from TB_CONSUMIDOR_SEC where cod_cliente = @CODCLIENTE and COD_CONSUMIDOR_relac = @CODCONSUMIDOR)) "
                End If

                ' Comparing a Date with Nothing tests it against the Date default (midnight, 1 Jan
                ' 0001), so a bound left unset adds no condition. The two bounds are independent:
                ' start only, end only, both or neither.
                If dateDe <> Nothing Then
                    sSQL &= "AND (TB_VENDAS.DTA_HRA_VENDA >= @sDataInicio) "
                End If

                If dateAte <> Nothing Then
                    sSQL &= "AND (TB_VENDAS.DTA_HRA_VENDA <= @sDataFim) "
                End If
                GoTo ProximoResp
            Case "PRA102"
                ' PRA102 uses the same consumer and sale-date filters as PRA101 over its own base
                ' text.
                sSQL = ComandoTxt.Monta_String("PRA102")
                'tratamento se é filtrado por consumidor ou se é filtrado por cliente ou se está vindo de todos os consumidores
                If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    sSQL &= "AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR) "
                ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    sSQL &= "AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR OR TB_DADOS_VENDAS.Cod_CONSUMIDOR in (select COD_CONSUMIDOR from TB_CONSUMIDOR_SEC where cod_cliente = @CODCLIENTE and COD_CONSUMIDOR_relac = @CODCONSUMIDOR)) "
                End If

                If dateDe <> Nothing Then
                    sSQL &= "AND (TB_VENDAS.DTA_HRA_VENDA >= @sDataInicio) "
                End If

                If dateAte <> Nothing Then
                    sSQL &= "AND (TB_VENDAS.DTA_HRA_VENDA <= @sDataFim) "
                End If
                GoTo ProximoResp
            Case "PRA103"
                sSQL = ComandoTxt.Monta_String("PRA103")
                'tratamento se é filtrado por consumidor ou se é filtrado por cliente ou se está vindo de todos os consumidores
                If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    sSQL &= "AND (TB_DADOS_VENDAS.COD_CONSUMIDOR=@CODCONSUMIDOR) "
                ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    sSQL &= "AND (TB_DADOS_VENDAS.COD_CONSUMIDOR=@CODCONSUMIDOR OR TB_DADOS_VENDAS.Cod_CONSUMIDOR in (select COD_CONSUMIDOR from TB_CONSUMIDOR_SEC where cod_cliente = @CODCLIENTE and COD_CONSUMIDOR_relac = @CODCONSUMIDOR)) "
                End If

                'tratamento para status da movimentção
                If dateDe <> Nothing Then
                    ' PRA103 and PRA104 bound the movement date in TB_ITENS_MOVIMENTACAO rather
                    ' than the sale date.
                    sSQL &= "AND (TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= @sDataInicio) "
                End If

                If dateAte <> Nothing Then
                    sSQL &= "AND (TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= @sDataFim) "
                End If

                ' The modal question is owned by oTela. A Yes answer sets bApenasAbertas and
                ' widens the status list to four parameters, while any other answer keeps two. The
                ' caller must therefore bind @status3 and @status4 only in the Yes case.
                If oMsg.SvMsgBox("Atenção", "Apresenta Vendas Quitadas?", MessageBoxIcon.Question, _
                                 oMsg.Botoes.Botao2 & ";" & oMsg.Botoes.Botao3 & ";", "&Sim;&Não;", oTela, _
                                 oMsg.LabelAlign.MiddleCenter) = Windows.Forms.DialogResult.Yes Then
                    bApenasAbertas = True
                    sSQL &= "AND TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO IN (@status1, @status2, @status3, @status4) "
                Else
                    bApenasAbertas = False
                    sSQL &= "AND TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO IN (@status1, @status2) "
                End If

                GoTo ProximoResp
            Case "PRA104"
                sSQL = ComandoTxt.Monta_String("PRA104")
                'tratamento se é filtrado por consumidor ou se é filtrado por cliente ou se está vindo de todos os consumidores
                If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    sSQL &= "AND (TB_DADOS_VENDAS.COD_CONSUMIDOR=@CODCONSUMIDOR) "
                ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    sSQL &= "AND (TB_DADOS_VENDAS.COD_CONSUMIDOR=@CODCONSUMIDOR OR TB_DADOS_VENDAS.Cod_CONSUMIDOR in (select COD_CONSUMIDOR from TB_CONSUMIDOR_SEC where cod_cliente = @CODCLIENTE and COD_CONSUMIDOR_relac = @CODCONSUMIDOR)) "
                End If

                If dateDe <> Nothing Then
                    sSQL &= "AND (TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= @sDataInicio) "
                End If

                If dateAte <> Nothing Then
                    sSQL &= "AND (TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= @sDataFim) "
                End If
                GoTo ProximoResp
            Case "PRA105"
                'tratamento do clearsale pendente de envio
                sSQL = ComandoTxt.Monta_String("PRA105")


                ' PRA105 takes no consumer filter, and its date bounds apply to the financial
                ' title date.
                If dateDe <> Nothing Then
                    sSQL &= "AND (TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO >= @sDataInicio) "
                End If

                If dateAte <> Nothing Then
                    sSQL &= "AND (TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO <= @sDataFim) "
                End If

                'não inserir aqui - está no manager
                sSQL &= " ORDER BY CASE WHEN ISNULL(TB_TITULO_FINANCEIRO.NRO_TITULO_GERADO,'') = '' THEN CASE WHEN ISNUMERIC(TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO) = 1 THEN CONVERT(BIGINT,TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO) ELSE 0 END ELSE ISNULL(TB_TITULO_FINANCEIRO.NRO_TITULO_GERADO,'') END "
                ' The ORDER BY appended just above makes the check after ProximoResp fail, so that
                ' whole block is skipped for PRA105 and this is its complete query. Titles without
                ' NRO_TITULO_GERADO sort by their numeric NRO_TITULO_FINANCEIRO, with non-numeric
                ' values counted as 0. The other titles sort by NRO_TITULO_GERADO.
                GoTo ProximoResp
            Case "PRA106"
                'tratamento do extrato do consumidor
                Dim ssql1 As String = New String("")
                Dim ssql2 As String = New String("")

                ' PRA106 builds two bracketed groups joined by OR. The first holds settled sales
                ' (status 'Q'). The second holds sales with status 'T' whose financial title
                ' status is not 'A'. Both groups require the client, a non-null title number and a
                ' payment method other than 1.
                sSQL = ComandoTxt.Monta_String("PRA106")

                ssql1 = "( TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & _
                        " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO IS NOT NULL AND " & _
                        " TB_VENDAS.STS_VENDA = 'Q' AND " & _
                        " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO <> 1 "

                ssql2 = "( TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & _
                        " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO IS NOT NULL AND " & _
                        " TB_VENDAS.STS_VENDA = 'T' AND " & _
                        " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO <> 1 "

                ' Consumer and date conditions are written into both groups, so neither side of
                ' the OR escapes them.
                If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    ssql1 &= " AND TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR "
                    ssql2 &= " AND TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR "
                ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                    ssql1 &= " AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR OR TB_DADOS_VENDAS.Cod_CONSUMIDOR in (select COD_CONSUMIDOR from TB_CONSUMIDOR_SEC where cod_cliente = @CODCLIENTE and COD_CONSUMIDOR_relac = @CODCONSUMIDOR))"
                    ssql2 &= " AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR OR TB_DADOS_VENDAS.Cod_CONSUMIDOR in (select COD_CONSUMIDOR from TB_CONSUMIDOR_SEC where cod_cliente = @CODCLIENTE and COD_CONSUMIDOR_relac = @CODCONSUMIDOR))"
                End If

                If dateDe <> Nothing Then
                    ssql1 &= " AND TB_VENDAS.DTA_HRA_VENDA >= @sDataInicio "
                    ssql2 &= " AND TB_VENDAS.DTA_HRA_VENDA >= @sDataInicio "
                End If

                If dateAte <> Nothing Then
                    ssql1 &= " AND TB_VENDAS.DTA_HRA_VENDA <= @sDataFim "
                    ssql2 &= " AND TB_VENDAS.DTA_HRA_VENDA <= @sDataFim "
                End If


                ' ssql1 closes plainly, while ssql2 closes after its extra title-status test. The
                ' result reads "( ... ) OR ( ... AND STS <> 'A')" followed by a line break.
                ssql1 &= " ) "
                ssql2 &= " AND TB_TITULO_FINANCEIRO.STS_TITULO_FINANCEIRO <> 'A') "

                sSQL &= ssql1 & " OR " & ssql2 & vbNewLine

                GoTo ProximoResp
            Case Else
                GoTo ProximoResp
        End Select
ProximoResp:

        ' This block runs only for non-empty text that has no " ORDER BY " yet; the test is
        ' upper-cased and space-padded. The check also keeps a second ORDER BY from being
        ' appended.
        If sSQL <> String.Empty AndAlso UCase(sSQL).IndexOf(" ORDER BY ") = -1 Then

            'adiciona os clientes marcados para processamento
            If ttRelatorio(iCodigo).sCodigo <> "PRA105" Then
                ' Each ticked row (MARCAR) adds one bracketed condition of number, date and store,
                ' taken from the coluna1, coluna4 and COD_LOJA cells. Single quotes in the text
                ' cells are doubled so they stay inside the SQL literal, and the date cell goes
                ' through CDate and oData.DToST. Example with rows 10 and 11 after an existing
                ' WHERE: " and ( (NRO = '10' AND ...) or (NRO = '11' AND ...) ) ".
                For iI = 0 To vendaDataGridView.RowCount - 1
                    If vendaDataGridView.Rows(iI).Cells("MARCAR").Value = True Then
                        'Pode ser solicitado 2 relatórios por vez, porém um deverá ser trocado pelo outro
                        If ttRelatorio(iCodigo).sCodigo = "PRA104" OrElse (ttRelatorio(iCodigo).sCodigo = "PRA103" AndAlso bApenasAbertas = False) Then
                            ' PRA104, and PRA103 when bApenasAbertas is False, match movements in
                            ' TB_ITENS_MOVIMENTACAO. The WHERE search runs on the upper-cased
                            ' text, so a lower-case where inside a consumer subquery also counts
                            ' and leads to " and (".
                            If UCase(sSQL).IndexOf("WHERE") = -1 Then
                                sSQL &= " WHERE ( " & _
                                        "(TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("coluna1").Value).Replace("'", "''") & "' AND " & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO ='" & oData.DToST(CDate(vendaDataGridView.Rows(iI).Cells("coluna4").Value)) & "' AND " & _
                                        " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("COD_LOJA").Value).Replace("'", "''") & "') "
                            Else
                                ' Whether a movement clause has already been written is found by
                                ' searching the text itself, so no counter is kept between
                                ' iterations. The first clause opens the bracket and each later
                                ' one joins it with "or".
                                If UCase(sSQL).IndexOf("TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '") = -1 Then
                                    sSQL &= " and ( " & _
                                        "(TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("coluna1").Value).Replace("'", "''") & "' AND " & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO ='" & oData.DToST(CDate(vendaDataGridView.Rows(iI).Cells("coluna4").Value)) & "' AND " & _
                                        " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("COD_LOJA").Value).Replace("'", "''") & "') "
                                Else
                                    sSQL &= " or " & _
                                        "(TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("coluna1").Value).Replace("'", "''") & "' AND " & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO ='" & oData.DToST(CDate(vendaDataGridView.Rows(iI).Cells("coluna4").Value)) & "' AND " & _
                                        " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("COD_LOJA").Value).Replace("'", "''") & "') "

                                End If

                            End If
                        Else
                            ' PRA106, and PRA103 when bApenasAbertas is True, leave the loop at
                            ' the first ticked row, so the grid never narrows them. Their status,
                            ' consumer and date conditions alone decide the rows.
                            If ttRelatorio(iCodigo).sCodigo = "PRA106" OrElse (ttRelatorio(iCodigo).sCodigo = "PRA103" AndAlso bApenasAbertas = True) Then
                                Exit For
                            End If
                            ' PRA101, PRA102 and PRA111 match sales in TB_VENDAS by number, sale
                            ' date and store. They use the same WHERE / and / or chaining as the
                            ' movement branch.
                            If UCase(sSQL).IndexOf("WHERE") = -1 Then
                                sSQL &= " WHERE ( " & _
                                    "(TB_VENDAS.NRO_VENDA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("coluna1").Value).Replace("'", "''") & "' AND " & _
                                    " TB_VENDAS.DTA_HRA_VENDA ='" & oData.DToST(CDate(vendaDataGridView.Rows(iI).Cells("coluna4").Value)) & "' AND " & _
                                    " TB_VENDAS.COD_LOJA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("COD_LOJA").Value).Replace("'", "''") & "') "
                            Else
                                If UCase(sSQL).IndexOf("TB_VENDAS.NRO_VENDA = '") = -1 Then
                                    sSQL &= " and ( " & _
                                    "(TB_VENDAS.NRO_VENDA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("coluna1").Value).Replace("'", "''") & "' AND " & _
                                    " TB_VENDAS.DTA_HRA_VENDA ='" & oData.DToST(CDate(vendaDataGridView.Rows(iI).Cells("coluna4").Value)) & "' AND " & _
                                    " TB_VENDAS.COD_LOJA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("COD_LOJA").Value).Replace("'", "''") & "') "
                                Else
                                    sSQL &= " or " & _
                                    "(TB_VENDAS.NRO_VENDA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("coluna1").Value).Replace("'", "''") & "' AND " & _
                                    " TB_VENDAS.DTA_HRA_VENDA ='" & oData.DToST(CDate(vendaDataGridView.Rows(iI).Cells("coluna4").Value)) & "' AND " & _
                                    " TB_VENDAS.COD_LOJA = '" & Convert.ToString(vendaDataGridView.Rows(iI).Cells("COD_LOJA").Value).Replace("'", "''") & "') "
                                End If
                            End If
                        End If
                    End If
                Next

                ' This closes the bracket opened by the first row clause. With no ticked rows
                ' nothing was opened, so nothing is closed and the parentheses stay balanced.
                If UCase(sSQL).IndexOf("TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '") >= 0 OrElse UCase(sSQL).IndexOf("TB_VENDAS.NRO_VENDA = '") >= 0 Then
                    sSQL &= " ) "
                End If
            End If

            ' The sort option is compared upper-cased, so "Data" and "DATA" match alike. Any
            ' unrecognised value falls to the Case Else default of each report.
            Select Case ttRelatorio(iCodigo).sCodigo
                Case "PRA101"
                    Select Case UCase(ttRelatorio(iCodigo).sOrdem)
                        Case "CÓDIGO"
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.COD_DEPENDENTE, TB_VENDAS.DTA_HRA_VENDA"
                        Case "DATA"
                            sSQL &= " ORDER BY TB_VENDAS.DTA_HRA_VENDA"
                        Case Else
                            ' The default for PRA101 sorts by consumer name, then sale date.
                            sSQL &= " ORDER BY NOME_CONSUMIDOR, TB_VENDAS.DTA_HRA_VENDA"
                    End Select

                Case "PRA103"
                    Select Case UCase(ttRelatorio(iCodigo).sOrdem)
                        Case "CÓDIGO"
                            sSQL &= " ORDER BY TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO"
                        Case "DATA"
                            sSQL &= " ORDER BY TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO,TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO"
                        Case "NOME"
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR,TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO"
                        Case Else
                            ' The default for PRA103 differs from "NOME": it sorts by movement
                            ' number first, then consumer name.
                            sSQL &= " ORDER BY TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO,TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                    End Select

                ' PRA104 aggregates per product, so GROUP BY COD_PRODUTO, DSC_PRODUTO must come
                ' before ORDER BY. That fragment has no leading space, so whatever precedes it
                ' must end in one. "NOME" and any other value both sort by description.
                Case "PRA104"
                    'barra a string para não vir erroneamente material de tela

                    sSQL &= "GROUP BY COD_PRODUTO, DSC_PRODUTO "

                    Select Case UCase(ttRelatorio(iCodigo).sOrdem)
                        Case "CÓDIGO"
                            sSQL &= " ORDER BY COD_PRODUTO"
                        Case "NOME"
                            sSQL &= " ORDER BY DSC_PRODUTO"
                        Case Else
                            sSQL &= " ORDER BY DSC_PRODUTO"
                    End Select

                Case "PRA105"
                    Select Case UCase(ttRelatorio(iCodigo).sOrdem)
                        Case "DATA"
                            sSQL &= " ORDER BY TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO, " &
                                    "CASE WHEN ISNUMERIC(TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO) = 1 THEN CONVERT(BIGINT,TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO) ELSE 0 END"
                        Case Else
                            sSQL &= " ORDER BY CASE WHEN ISNUMERIC(TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO) = 1 THEN CONVERT(BIGINT,TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO) ELSE 0 END , " &
                                    "TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO"
                    End Select

                Case "PRA111"
                    Select Case UCase(ttRelatorio(iCodigo).sOrdem)
                        Case "CÓDIGO"
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.COD_DEPENDENTE, TB_VENDAS.DTA_HRA_VENDA"
                        Case "DATA"
                            ' For PRA111, "DATA" and the default both sort by consumer name, then
                            ' sale date. Only "CÓDIGO" leads with the dependent code.
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, TB_VENDAS.DTA_HRA_VENDA"
                        Case Else
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, TB_VENDAS.DTA_HRA_VENDA"
                    End Select

                ' Here Case Else serves PRA102 and PRA106. Under every option, PRA106 adds the
                ' movement number as a second sort key.
                Case Else
                    Select Case UCase(ttRelatorio(iCodigo).sOrdem)
                        Case "CÓDIGO"
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.COD_DEPENDENTE"
                            If ttRelatorio(iCodigo).sCodigo = "PRA106" Then
                                sSQL &= ", TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO"
                            End If

                        Case "DATA"
                            ' "DATA" sorts PRA102 by sale date. PRA106 reaches the Else branch and
                            ' sorts by movement date, then movement number.
                            If ttRelatorio(iCodigo).sCodigo = "PRA102" OrElse ttRelatorio(iCodigo).sCodigo = "PRA101" Then
                                sSQL &= " ORDER BY TB_VENDAS.DTA_HRA_VENDA"
                            Else
                                sSQL &= " ORDER BY TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO "
                                If ttRelatorio(iCodigo).sCodigo = "PRA106" Then
                                    sSQL &= ", TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO "
                                End If

                            End If
                        Case "NOME"
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                            If ttRelatorio(iCodigo).sCodigo = "PRA106" Then
                                sSQL &= ", TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO "
                            End If

                        Case Else
                            sSQL &= " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                            If ttRelatorio(iCodigo).sCodigo = "PRA106" Then
                                sSQL &= ", TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO"
                            End If
                    End Select
            End Select
        End If

    End Function


#End Region

End Module
