' Builds the SQL batches that apply a controlled-product movement's lots to the item,
' controlled-record and lot tables, and recomputes running stock figures. Most methods only
' concatenate commands into a string and return it for the caller to run; Conciliacao is the only
' one that executes its own batch. Atualiza_TB_ITEM and AtualizaLote both start from
' PsqLoteMovimentacao, whose first table supplies the item row that prices and sequence numbers
' are taken from. AtualizaLote passes the work to CorrigeLote, which moves quantity between the
' previous and the chosen lot. Shared form state such as _drPesquisa (the selected movement),
' _oComando and _oAdo is read throughout.
Imports Conexao.ADOSeven
Imports Auxiliares

Partial Public Class FormMovimentacao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a value into text that can sit inside a single-quoted SQL literal. Null and DBNull
    ''' become an empty string, and each quote is doubled, so O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function TextoSql(valor As Object) As String
        If valor Is Nothing OrElse valor Is DBNull.Value Then Return String.Empty
        Return valor.ToString.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the concatenated commands without running them. The kind of command depends on
    ''' whether lots were swapped and on whether the movement is a sale with buyer and patient
    ''' names. bRetorno is passed as False from every branch.
    ''' </summary>
    Protected Function AtualizaControlados() As String
        Dim bRetorno As Boolean = False
        Dim sSql As String

        Try
            sSql = String.Empty

            ' When lots were swapped, one command is built per lot row. Otherwise a single command
            ' is built with sequence 0.
            If Me._bTrocou AndAlso Me._dtLote.Rows.Count > 0 Then

                For i = 0 To Me._dtLote.Rows.Count - 1
                    Dim dr As DataRow = Me._dtLote.Rows(i)
                    ' CarregaEstrutura runs before each command is built from strAtualiza, and
                    ' iSeq is then written back to the row. The row therefore holds whatever iSeq
                    ' contains after that call.
                    Dim iSeq As Integer = dr("ISEQ")
                    Me.CarregaEstrutura(iSeq)
                    dr("ISEQ") = iSeq
                    sSql += ClassComandos.AtualizaControlados(strAtualiza, bRetorno)
                Next

            Else

                ' Only sales ('V') where both buyer and patient are non-empty use the variant that
                ' also takes those names. All other cases fall through to the plain command.
                If Me._drPesquisa("FLG_MOV").ToString = "V" AndAlso
                    Me._drPesquisa("DSC_COMPRADOR").ToString <> String.Empty AndAlso
                    Me._drPesquisa("DSC_PACIENTE").ToString <> String.Empty Then

                    Dim iSeq As Integer = 0
                    Me.CarregaEstrutura(iSeq)

                    sSql += ClassComandos.AtualizaControladosNew(strAtualiza,
                                                                 bRetorno,
                                                                 Me._drPesquisa("DSC_COMPRADOR").ToString,
                                                                 Me._drPesquisa("DSC_PACIENTE").ToString)

                Else
                    Dim iSeq As Integer = 0
                    Me.CarregaEstrutura(iSeq)

                    sSql += ClassComandos.AtualizaControlados(strAtualiza, bRetorno)

                End If

            End If

            Return sSql

        Catch ex As Exception
            ' Errors are rethrown with the method name in front, so the caller sees which step of
            ' the update failed.
            Throw New Exception("AtualizaControlados -" & vbNewLine &
                                ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds one item command and one controlled-record command per lot in _dtLote, splitting the
    ''' first item row's values in proportion to each lot's quantity. As a side effect it writes the
    ''' chosen fiscal sequence into each lot row's ISEQ column.
    ''' </summary>
    Protected Function Atualiza_TB_ITEM(_dtLote As DataTable,
                                        strMovimentacao As EstruturaControlados.MovimentacaoControlados) As String

        Dim dsMovimentacao As DataSet = New DataSet()
        Dim dtItemMovimentacao As DataTable = New DataTable()
        Dim dtLote As DataTable = New DataTable()
        Dim dtLote_Final As DataTable = New DataTable
        Dim sLote As String = New String("")
        Dim sSql As String = New String("")
        Dim dQtdLote As Decimal
        Dim dQtdTotalLote As Decimal
        Dim iSeq As Integer = 0

        Try

            ' Only table 0, the item rows, is used below, and every value is read from its first
            ' row.
            dsMovimentacao = PsqLoteMovimentacao(strMovimentacao)
            dtItemMovimentacao = New DataTable()
            dtLote = New DataTable()
            If dsMovimentacao.Tables(0).Rows.Count > 0 Then dtItemMovimentacao = dsMovimentacao.Tables(0)
            If dsMovimentacao.Tables(1).Rows.Count > 0 Then dtLote = dsMovimentacao.Tables(0)

            ' If the movement has no item row or there are no lots, no commands are built, but the
            ' quantity check at the end still runs with a total of 0.
            If dtItemMovimentacao.Rows.Count > 0 AndAlso _dtLote.Rows.Count > 0 Then

                For i As Integer = 0 To _dtLote.Rows.Count - 1
                    Dim drLote As DataRow = _dtLote.Rows(i)
                    sLote = drLote("NRO_LOTE").ToString
                    dQtdLote = Convert.ToDecimal(drLote("QUANTIDADE"))
                    ' The running total of lot quantities is checked against the movement's
                    ' ordered quantity after the loop.
                    dQtdTotalLote = dQtdTotalLote + dQtdLote
                    ' These fields are cleared for every lot so values from the previous lot never
                    ' carry over. For non-sales the discounts stay Nothing.
                    strMovimentacao.dVlrDescTotal = Nothing
                    strMovimentacao.dVlrDescCaixa = Nothing
                    strMovimentacao.dVlrLiquido = Nothing

                    If Me._drPesquisa("FLG_MOV").ToString = "V" Then
                        ' The discounts are spread by quantity. For example, VLR_DESC_CAIXA 6,
                        ' QTD_PEDIDO 3 and a lot of 2 give 6 / 3 × 2 = 4.
                        strMovimentacao.dVlrDescCaixa = (dtItemMovimentacao.Rows(0)("VLR_DESC_CAIXA") / dtItemMovimentacao.Rows(0)("QTD_PEDIDO")) * dQtdLote
                        strMovimentacao.dVlrDescTotal = (dtItemMovimentacao.Rows(0)("VLR_DESC_TOTAL") / dtItemMovimentacao.Rows(0)("QTD_PEDIDO")) * dQtdLote
                    End If

                    ' A stored net value above zero is prorated the same way. For example, 30 / 3
                    ' × 2 = 20.
                    If dtItemMovimentacao.Rows(0)("VLR_LIQUIDO") IsNot DBNull.Value AndAlso dtItemMovimentacao.Rows(0)("VLR_LIQUIDO") > 0 Then
                        strMovimentacao.dVlrLiquido = (dtItemMovimentacao.Rows(0)("VLR_LIQUIDO") / dtItemMovimentacao.Rows(0)("QTD_PEDIDO")) * dQtdLote
                    Else
                        ' Without a net value, the unit net is VLR_ITEM minus discounts 1 to 3 and
                        ' the per-unit cash discount. For example, item 10, discounts 1, 0 and 0,
                        ' cash discount 6 and QTD_PEDIDO 3 give (10 − (1 + 2)) × 2 = 14 for a lot
                        ' of 2.
                        strMovimentacao.dVlrLiquido = (dtItemMovimentacao.Rows(0)("VLR_ITEM") - (dtItemMovimentacao.Rows(0)("VLR_DESC_1") + dtItemMovimentacao.Rows(0)("VLR_DESC_2") + dtItemMovimentacao.Rows(0)("VLR_DESC_3") + (dtItemMovimentacao.Rows(0)("VLR_DESC_CAIXA") / dtItemMovimentacao.Rows(0)("QTD_PEDIDO")))) * dQtdLote
                    End If

                    strMovimentacao.dQuantidade = dQtdLote
                    strMovimentacao.dQtaPedido = Convert.ToDecimal(dtItemMovimentacao.Rows(0)("QTD_PEDIDO"))
                    strMovimentacao.sLote = sLote
                    strMovimentacao.sLoja = Me._sLoja
                    strMovimentacao.sProduto = dtItemMovimentacao.Rows(0)("COD_PRODUTO").ToString

                    strMovimentacao.sDataMovimentacao = _oData.DToST(dtItemMovimentacao.Rows(0)("DTA_MOVIMENTACAO").ToString, False)
                    strMovimentacao.sMovimentacao = dtItemMovimentacao.Rows(0)("NRO_MOVIMENTACAO").ToString
                    strMovimentacao.sFlag = dtItemMovimentacao.Rows(0)("FLG_MOVIMENTACAO").ToString
                    ' New lots need fresh sequence numbers. Existing lots keep the item row's
                    ' IDE_SEQFIS.
                    If _dtLote.Rows(i)("NOVO").ToString = "S" Then
                        ' While iSeq is still 0, the next sequence is fetched from the database.
                        ' After one fetch succeeds, later new lots just count up, so a result of 7
                        ' gives 7, 8, 9.
                        If iSeq = 0 Then
                            Me._oComando.CommandText = ClassComandos.NovoIde(strMovimentacao.sLoja,
                                                                             strMovimentacao.sFlag,
                                                                             strMovimentacao.sMovimentacao,
                                                                             strMovimentacao.sDataMovimentacao)
                            If _oAdo.GenericReadSql(dtLote_Final, Me._oComando, "IDE", Nothing, True) AndAlso dtLote_Final.Rows.Count > 0 Then
                                iSeq = dtLote_Final.Rows(0).Item(0)
                                strMovimentacao.iSeqfis = iSeq
                            Else
                                ' If the fetch fails, the fallback is the item's IDE_SEQFIS plus
                                ' the row index. iSeq stays 0, so the next new lot queries again.
                                strMovimentacao.iSeqfis = dtItemMovimentacao.Rows(0)("IDE_SEQFIS") + i
                            End If
                        Else
                            iSeq = iSeq + 1
                            strMovimentacao.iSeqfis = iSeq
                        End If

                        ' The assigned sequence is stored back in the caller's lot table, where
                        ' AtualizaControlados later reads ISEQ.
                        _dtLote.Rows(i)("ISEQ") = strMovimentacao.iSeqfis
                    Else
                        strMovimentacao.iSeqfis = dtItemMovimentacao.Rows(0)("IDE_SEQFIS")
                        _dtLote.Rows(i)("ISEQ") = strMovimentacao.iSeqfis
                    End If

                    strMovimentacao.sMs = Me._drPesquisa("COD_MS").ToString
                    ' Each lot adds two commands, in this order: item row first, then controlled
                    ' record.
                    sSql += ClassComandos.LoteItensMovimentacao(strMovimentacao)

                    sSql += ClassComandos.LoteItensControlado(strMovimentacao)

                Next

            End If

            ' Throwing here discards every command built above. For example, lots of 2 and 2
            ' against QTD_PEDIDO 3 give 4 > 3 and fail.
            If dQtdTotalLote > Me._drPesquisa("QTD_PEDIDO") Then Throw New Exception("Atualiza_TB_ITEM" & vbNewLine &
                                                                                     "Quantidade de Lote Maior que a Quantidade Movimentada !")

            Return sSql
        Catch ex As Exception
            Throw New Exception("Atualiza_TB_ITEM -" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns lot-correction commands only when the movement has an item row and lots exist;
    ''' otherwise it returns an empty string. sMsgOcor is set by CorrigeLote.
    ''' </summary>
    Protected Function AtualizaLote(_dtLote As DataTable,
                                    strMovimentacao As EstruturaControlados.MovimentacaoControlados,
                                    ByRef sMsgOcor As String) As String

        Dim dtItemMovimentacao As DataTable
        Dim dsMovimentacao As DataSet = New DataSet()
        Dim sSql As String = New String("")

        Try

            dtItemMovimentacao = New DataTable()
            dsMovimentacao = PsqLoteMovimentacao(strMovimentacao)
            If dsMovimentacao.Tables(0).Rows.Count > 0 Then dtItemMovimentacao = dsMovimentacao.Tables(0)

            If dtItemMovimentacao.Rows.Count > 0 AndAlso _dtLote.Rows.Count > 0 Then
                sSql += CorrigeLote(_dtLote, sMsgOcor)
            End If

            Return sSql

        Catch ex As Exception
            Throw New Exception("AtualizaLote -" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites the stock before and stock after on every item row of one movement, product, store
    ''' and date, then runs the batch. It returns False when no rows are found.
    ''' </summary>
    Private Function Conciliacao(strMov As EstruturaControlados.MovimentacaoControlados) As Boolean
        Dim dt As DataTable = New DataTable()
        Dim dQtdAntes As Decimal = 0, dQtdPedido As Decimal = 0
        Dim sSql As String = New String("")

        Try
            Conciliacao = False
            ' The ORDER BY on IDE_SEQFIS sets the order in which the running stock is chained
            ' below.
            Me._oComando.CommandText = " SELECT " & vbNewLine &
                " COD_PRODUTO, " & vbNewLine &
                " NRO_MOVIMENTACAO, " & vbNewLine &
                " FLG_MOVIMENTACAO, " & vbNewLine &
                " DTA_MOVIMENTACAO, " & vbNewLine &
                " QTD_ESTOQUE_ANTERIOR, " & vbNewLine &
                " QTD_PEDIDO, " & vbNewLine &
                " QTD_ESTOQUE, " & vbNewLine &
                " IDE_SEQFIS " & vbNewLine &
                " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                " WHERE " & vbNewLine &
                " FLG_MOVIMENTACAO = '" & TextoSql(strMov.sFlag) & "' AND " & vbNewLine &
                " NRO_MOVIMENTACAO = '" & TextoSql(strMov.sMovimentacao) & "' AND " & vbNewLine &
                " COD_LOJA = '" & TextoSql(strMov.sLoja) & "' AND  " & vbNewLine &
                " COD_PRODUTO = '" & TextoSql(strMov.sProduto) & "' AND " & vbNewLine &
                " DTA_MOVIMENTACAO = '" & TextoSql(strMov.sDataMovimentacao) & "' " & vbNewLine &
                " ORDER BY IDE_SEQFIS " & vbNewLine

            If _oAdo.GenericReadSql(dt, Me._oComando, "Mov", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                ' A null starting stock leaves the chain starting at 0.
                If dt.Rows(0)("QTD_ESTOQUE_ANTERIOR") IsNot DBNull.Value Then dQtdAntes = dt.Rows(0)("QTD_ESTOQUE_ANTERIOR")

                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Each row's stock after equals its stock before minus its QTD_PEDIDO, and
                    ' that result becomes the next row's stock before. Only the first row's
                    ' QTD_ESTOQUE_ANTERIOR is read. For example, starting at 10 with orders of 3
                    ' and 2 gives 10→7, then 7→5. Rows are chained in IDE_SEQFIS order.
                    Dim dQtdEstoque As Decimal = dQtdAntes - dt.Rows(i)("QTD_PEDIDO")
                    ' Decimals are written with commas turned into dots so the SQL number literal
                    ' parses whatever the current culture's separator is.
                    sSql += " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                        " QTD_ESTOQUE_ANTERIOR = " & dQtdAntes.ToString.Replace(",", ".") & " ," & vbNewLine &
                        " QTD_ESTOQUE = " & dQtdEstoque.ToString.Replace(",", ".") & vbNewLine &
                    " WHERE " & vbNewLine &
                    " FLG_MOVIMENTACAO = '" & TextoSql(strMov.sFlag) & "' AND " & vbNewLine &
                    " NRO_MOVIMENTACAO = '" & TextoSql(strMov.sMovimentacao) & "' AND " & vbNewLine &
                    " COD_LOJA = '" & TextoSql(strMov.sLoja) & "' AND  " & vbNewLine &
                    " COD_PRODUTO = '" & TextoSql(strMov.sProduto) & "' AND " & vbNewLine &
                    " DTA_MOVIMENTACAO = '" & TextoSql(strMov.sDataMovimentacao) & "' AND " & vbNewLine &
                    " IDE_SEQFIS = " & dt.Rows(i)("IDE_SEQFIS") & vbNewLine
                    dQtdAntes = dQtdEstoque
                Next

                ' All updates go in one batch through the main command.
                Me._oComando.CommandText = sSql
                Conciliacao = _oAdo.GenericExecSqlNonQuery(Me._oComando,
                                                                   True,
                                                                   False,
                                                                   True,
                                                                   True)
                ' Sales also run the same batch through the local command. In that case the
                ' returned value is the result of this second run.
                If strMov.sFlag = "V" Then
                    Me._ocomandoLocal.CommandText = sSql
                    Conciliacao = _oAdo.GenericExecSqlNonQuery(Me._ocomandoLocal,
                                                                       True,
                                                                       False,
                                                                       True,
                                                                       True)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro Conciliacao" & vbNewLine & ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Moves the movement's quantity off the previously recorded lot (drs1, from _drPesquisa) and
    ''' onto the chosen lot (drs2, from the first row of dtLote only). It returns the commands and a
    ''' message describing which swap happened.
    ''' </summary>
    Protected Function CorrigeLote(dtLote As DataTable, ByRef sMsgOcor As String) As String
        Dim dt As DataTable = New DataTable()
        Dim drs1(), drs2() As DataRow
        Dim sSql As String = New String("")

        Try
            ' The product's lots come from Pesquisa with mode "L". Both lookups below filter this
            ' table in memory.
            dt = Pesquisa("L", Me._drPesquisa("COD_PRODUTO").ToString, Nothing)

            If Me._drPesquisa IsNot Nothing Then

                With Me._drPesquisa
                    ' An active ('A') match is preferred, latest expiry first. If none is found,
                    ' an exhausted ('E') match is used.
                    drs1 = dt.Select("NRO_LOTE = '" & TextoSql(.Item("NRO_LOTE")) & "' AND STATUS_LOTE ='A'", "DTA_VENCIMENTO DESC")
                    If drs1 Is Nothing OrElse drs1.Count = 0 Then drs1 = dt.Select("NRO_LOTE = '" & TextoSql(.Item("NRO_LOTE")) & "' AND STATUS_LOTE ='E'", "DTA_VENCIMENTO DESC")
                    ' For the chosen lot, an active match with the earliest expiry is preferred;
                    ' the exhausted fallback is sorted latest first.
                    drs2 = dt.Select("NRO_LOTE = '" & TextoSql(dtLote.Rows(0).Item("NRO_LOTE")) & "' AND STATUS_LOTE ='A'", "DTA_VENCIMENTO ASC")
                    If drs2 Is Nothing OrElse drs2.Count = 0 Then drs2 = dt.Select("NRO_LOTE = '" & TextoSql(dtLote.Rows(0).Item("NRO_LOTE")) & "' AND STATUS_LOTE ='E'", "DTA_VENCIMENTO DESC")

                    ' When both lots exist, the quantity goes back to the old lot and comes off
                    ' the new one. When neither exists, no SQL is produced and sMsgOcor is left
                    ' unchanged.
                    If drs2 IsNot Nothing AndAlso drs1 IsNot Nothing AndAlso drs1.Count > 0 AndAlso drs2.Count > 0 Then

                        sSql += " UPDATE TB_LOTE SET " & vbNewLine &
                        " QTA_LOTE = ISNULL(QTA_LOTE,0) + " & .Item("QTD_PEDIDO").ToString.Replace(",", ".") & vbNewLine

                        ' An exhausted old lot is reactivated because it is receiving quantity
                        ' back.
                        If drs1(0).Item("STATUS_LOTE") = "E" Then
                            sSql += " ,STATUS_LOTE = 'A' " & vbNewLine
                        End If

                        ' Dates are matched as SQL Server style-112 text (yyyymmdd), so DToS must
                        ' produce the same form.
                        sSql += " WHERE " & vbNewLine &
                        " NRO_LOTE = '" & TextoSql(drs1(0).Item("NRO_LOTE")) & "' AND " & vbNewLine &
                        " COD_PRODUTO = '" & TextoSql(drs1(0).Item("COD_PRODUTO")) & "' AND " & vbNewLine &
                        " NRO_MOVIMENTACAO = '" & TextoSql(drs1(0).Item("NRO_MOVIMENTACAO")) & "' AND " & vbNewLine &
                        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Me._oData.DToS(drs1(0).Item("DTA_MOVIMENTACAO")) & "'" & vbNewLine


                        ' The status follows the balance after the subtraction. For example,
                        ' QTA_LOTE 5 minus QTD_PEDIDO 5 gives 0, so the lot becomes 'E'; minus 3
                        ' leaves 2 and 'A'.
                        sSql += " UPDATE TB_LOTE SET " & vbNewLine &
                        " QTA_LOTE = ISNULL(QTA_LOTE,0) - " & .Item("QTD_PEDIDO").ToString.Replace(",", ".") & "," & vbNewLine &
                        " STATUS_LOTE = CASE WHEN (ISNULL(QTA_LOTE,0) - " & .Item("QTD_PEDIDO").ToString.Replace(",", ".") & ") <= 0 THEN 'E' ELSE 'A' END " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " NRO_LOTE = '" & TextoSql(drs2(0).Item("NRO_LOTE")) & "' AND " & vbNewLine &
                        " COD_PRODUTO = '" & TextoSql(drs2(0).Item("COD_PRODUTO")) & "' AND " & vbNewLine &
                        " NRO_MOVIMENTACAO = '" & TextoSql(drs2(0).Item("NRO_MOVIMENTACAO")) & "' AND " & vbNewLine &
                        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Me._oData.DToS(drs2(0).Item("DTA_MOVIMENTACAO")) & "'" & vbNewLine

                        sMsgOcor = "TROCOU LOTE EXISTENTE " & Me._drPesquisa("NRO_LOTE") & " PELO EXISTENTE " & dtLote.Rows(0).Item("NRO_LOTE")

                    ElseIf drs2 IsNot Nothing AndAlso drs2.Count > 0 Then

                        ' The old lot was not found, so quantity is only taken from the chosen
                        ' lot.
                        sSql += " UPDATE TB_LOTE SET " & vbNewLine &
                        " QTA_LOTE = ISNULL(QTA_LOTE,0) - " & .Item("QTD_PEDIDO").ToString.Replace(",", ".") & ", " & vbNewLine &
                        " STATUS_LOTE = CASE WHEN (ISNULL(QTA_LOTE,0) - " & .Item("QTD_PEDIDO").ToString.Replace(",", ".") & ") <= 0 THEN 'E' ELSE 'A' END " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " NRO_LOTE = '" & TextoSql(drs2(0).Item("NRO_LOTE")) & "' AND " & vbNewLine &
                        " COD_PRODUTO = '" & TextoSql(drs2(0).Item("COD_PRODUTO")) & "' AND " & vbNewLine &
                        " NRO_MOVIMENTACAO = '" & TextoSql(drs2(0).Item("NRO_MOVIMENTACAO")) & "' AND " & vbNewLine &
                        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Me._oData.DToS(drs2(0).Item("DTA_MOVIMENTACAO")) & "'" & vbNewLine

                        sMsgOcor = "TROCOU LOTE INEXISTENTE " & Me._drPesquisa("NRO_LOTE") & " PELO EXISTENTE " & dtLote.Rows(0).Item("NRO_LOTE")

                    ElseIf drs1 IsNot Nothing AndAlso drs1.Count > 0 Then

                        ' The chosen lot was not found, so quantity is only returned to the old
                        ' lot.
                        sSql += " UPDATE TB_LOTE SET " & vbNewLine &
                        " QTA_LOTE = ISNULL(QTA_LOTE,0) + " & .Item("QTD_PEDIDO").ToString.Replace(",", ".") & vbNewLine

                        If drs1(0).Item("STATUS_LOTE") = "E" Then
                            sSql += " ,STATUS_LOTE = 'A' " & vbNewLine
                        End If

                        sSql += " WHERE " & vbNewLine &
                        " NRO_LOTE = '" & TextoSql(drs1(0).Item("NRO_LOTE")) & "' AND " & vbNewLine &
                        " COD_PRODUTO = '" & TextoSql(drs1(0).Item("COD_PRODUTO")) & "' AND " & vbNewLine &
                        " NRO_MOVIMENTACAO = '" & TextoSql(drs1(0).Item("NRO_MOVIMENTACAO")) & "' AND " & vbNewLine &
                        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Me._oData.DToS(drs1(0).Item("DTA_MOVIMENTACAO")) & "'" & vbNewLine

                        sMsgOcor = "TROCOU LOTE EXISTENTE " & Me._drPesquisa("NRO_LOTE") & " PELO INEEXISTENTE " & dtLote.Rows(0).Item("NRO_LOTE")

                    End If

                End With

            End If

            Return sSql

        Catch ex As Exception
            Throw New Exception("CorrigeLote -" & vbNewLine & ex.Message)
        End Try

    End Function

End Class
