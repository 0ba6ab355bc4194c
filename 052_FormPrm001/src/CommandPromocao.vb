' Builds SQL Server batch text for keeping promotions, their store links, their line and product
' entries, and the TB_DELETADO markers that record removals; the methods return SQL text for a
' caller to run. Values go into the text as literals: strings pass through Literal, which doubles
' single quotes, and decimals have commas swapped for dots. Several batches instead refer to
' @CODPROMOCAO or @CODLOJA, which the executing command must bind. The delete builders share one
' pattern: remove the rows, compute @MAX as the next IDE_SEQFIS for the promotion and store, then
' insert a marker. Most builders catch any exception and return an empty string, while UpdateLoja
' rethrows and PromoQtd has no handler.
Imports Auxiliares.Publicas

''' <summary>
''' Holds only shared functions and no fields, so there is no instance state. Each result depends
''' only on the arguments, except in Promo, which also reads the shared multistore flag and store
''' code, and in Produto, which also uses the objAUX check.
''' </summary>
Public Class CommandPromocao

    ''' <summary>
    ''' Returns a batch that removes one line from a promotion and records the removal in
    ''' TB_DELETADO, with the line code kept in COD_AUXILIAR. The DELETE does not filter by store,
    ''' but the marker is written for sCodLoja only.
    ''' </summary>
    Public Shared Function DeleteLinha(ByVal sCodLinha As String, ByVal sCodPromo As String, _
                                       ByVal sCodLoja As String, ByVal bDeclara As Boolean) As String
        Try
            '------------------------------------------------------------------------------------------ 
            DeleteLinha = " DELETE TB_PROMO_LINHA " & _
                          " WHERE " & _
                          " COD_LINHA_PRODUTO = '" & Literal(sCodLinha) & "' AND " & _
                          " COD_PROMOCAO = '" & Literal(sCodPromo) & "' " & vbNewLine
            ' bDeclara must be True for the first builder in a batch that uses @MAX and False for
            ' every later one. T-SQL rejects a second DECLARE of the same variable in one batch,
            ' and the SELECT into @MAX fails if no DECLARE came before it.
            If bDeclara Then
                DeleteLinha &= " DECLARE @MAX INT " & vbNewLine
            End If
            ' @MAX becomes the next sequence number for this promotion, store and flag 'M'. With
            ' no marker rows, ISNULL yields 0 and @MAX is 1; if the highest IDE_SEQFIS is 4, @MAX
            ' is 5. The filter ignores COD_AUXILIAR, so lines, products and stores of one
            ' promotion and store share one sequence. The guarded INSERT that follows adds a
            ' marker only when none exists for this line, promotion and store, so repeating the
            ' call keeps one row.
            DeleteLinha &= " SELECT @MAX = (SELECT ISNULL(MAX(IDE_SEQFIS),0) + 1 " & _
                            " FROM TB_DELETADO " & _
                           " WHERE " & _
                           "	COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                           "	COD_LOJA = '" & Literal(sCodLoja) & "' AND " & _
                           "	FLG_DELETADO = 'M')" & vbNewLine
            '----------------Insere Tabela Deleção------------
            DeleteLinha &= " IF NOT EXISTS ( " & _
                                "SELECT " & _
                                "COD_DELETADO " & _
                                "FROM TB_DELETADO " & _
                                " WHERE " & _
                                " FLG_DELETADO = 'M' AND " & _
                                " COD_AUXILIAR = '" & Literal(sCodLinha) & "' AND " & _
                                " COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                                " COD_LOJA = '" & Literal(sCodLoja) & "' " & _
                                ") " & vbNewLine & _
                      " BEGIN " & vbNewLine & _
                      "          INSERT INTO TB_DELETADO( " & vbNewLine & _
                      "                      COD_DELETADO, " & vbNewLine & _
                      "                      FLG_DELETADO, " & vbNewLine & _
                      "                      IDE_SEQFIS, " & vbNewLine & _
                      "                      COD_LOJA, " & vbNewLine & _
                      "                      COD_AUXILIAR, " & vbNewLine & _
                      "                      DTA_DELETADO) " & vbNewLine & _
                      "                         VALUES( " & vbNewLine & _
                      "                      '" & Literal(sCodPromo) & "', " & vbNewLine & _
                      "                      'M', " & vbNewLine & _
                      "                      @MAX, " & vbNewLine & _
                      "                      '" & Literal(sCodLoja) & "', " & vbNewLine & _
                      "                      '" & Literal(sCodLinha) & "', " & vbNewLine & _
                      "                      GETDATE()) " & vbNewLine & _
                      " END " & vbNewLine
            '-------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' On any exception the caller gets an empty string instead of a partly built batch.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Removes every store link of the promotion, whatever the list holds. It then writes one
    ''' store-level marker, with COD_AUXILIAR NULL, for each store code in sCodLoja.
    ''' </summary>
    Public Shared Function DeletePromoLoja(ByVal sCodLoja As List(Of String), ByVal sCodPromo As String) As String
        Try
            DeletePromoLoja = " DELETE TB_PROMO_LOJA " & _
                            " WHERE " & _
                            " COD_PROMOCAO = '" & Literal(sCodPromo) & "' " & vbNewLine
            ' An empty list leaves only the DELETE: no DECLARE and no marker.
            For x As Integer = 0 To sCodLoja.Count - 1
                ' The DECLARE is emitted once, before the first use of @MAX. For that reason this
                ' batch cannot be joined to another builder's output that already declared @MAX.
                If x = 0 Then
                    DeletePromoLoja &= " DECLARE @MAX INT " & vbNewLine
                End If
                ' @MAX is recomputed for each store, because SELECT reassigns it, so every store
                ' gets its own next number. The existence check that follows also requires
                ' DTA_DOWN IS NULL. A pending marker for the store therefore blocks a duplicate,
                ' but once DTA_DOWN has a value a new marker row is added.
                DeletePromoLoja &= " SELECT @MAX = (SELECT ISNULL(MAX(IDE_SEQFIS),0) + 1 " & _
                                   " FROM TB_DELETADO " & _
                                   " WHERE " & _
                                   "	COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                                   "	COD_LOJA = '" & Literal(sCodLoja(x)) & "' AND " & _
                                   "	FLG_DELETADO = 'M')" & vbNewLine
                '----------------Insere Tabela Deleção------------
                DeletePromoLoja &= " IF NOT EXISTS ( " & _
                       "SELECT " & _
                       "COD_DELETADO " & _
                       "FROM TB_DELETADO " & _
                       " WHERE " & _
                       " FLG_DELETADO = 'M' AND " & _
                       " COD_AUXILIAR IS NULL AND " & _
                       " DTA_DOWN IS NULL AND " & _
                       " COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                       " COD_LOJA = '" & Literal(sCodLoja(x)) & "' " & _
                       ") " & vbNewLine & _
             " BEGIN " & vbNewLine & _
             "          INSERT INTO TB_DELETADO( " & vbNewLine & _
             "                      COD_DELETADO, " & vbNewLine & _
             "                      FLG_DELETADO, " & vbNewLine & _
             "                      IDE_SEQFIS, " & vbNewLine & _
             "                      COD_LOJA, " & vbNewLine & _
             "                      COD_AUXILIAR, " & vbNewLine & _
             "                      DTA_DELETADO) " & vbNewLine & _
             "                         VALUES( " & vbNewLine & _
             "                      '" & Literal(sCodPromo) & "', " & vbNewLine & _
             "                      'M', " & vbNewLine & _
             "                      @MAX, " & vbNewLine & _
             "                      '" & Literal(sCodLoja(x)) & "', " & vbNewLine & _
             "                      NULL, " & vbNewLine & _
             "                      GETDATE()) " & vbNewLine & _
             " END " & vbNewLine
                '-----------------------------------------------------------
            Next

        Catch ex As Exception
            ' If sCodLoja is Nothing, reading Count throws, and the handler returns an empty
            ' string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Removes a product from a promotion and records it in TB_DELETADO. iCompra and iPague
    ''' identify a buy-and-pay tier. sDtFatat bounds which existing markers count as current, and
    ''' bDeclare follows the same first-in-batch rule as DeleteLinha.
    ''' </summary>
    Public Shared Function DeletePromoProd(ByVal sCodProd As String, ByVal sCodPromo As String, _
                                           ByVal sCodLoja As String, ByVal bDeclare As Boolean, _
                                           ByVal iCompra As Integer, ByVal iPague As Integer, _
                                           ByVal sDtFatat As String) As String
        Try
            ' When iCompra is positive, only the tier with matching QTD_COMPRE and QTD_PAGUE is
            ' deleted; for example, 3 and 2 remove just the buy-3-pay-2 row. When iCompra is zero
            ' or negative, every row of the product in the promotion is deleted.
            If iCompra > 0 Then
                DeletePromoProd = " DELETE TB_PROMO_PRODUTO " & _
                                  " WHERE " & _
                                  " COD_PRODUTO = '" & Literal(sCodProd) & "' AND " & _
                                  " COD_PROMOCAO = '" & Literal(sCodPromo) & "' AND " & vbNewLine & _
                                  " QTD_COMPRE = " & iCompra & " AND " & vbNewLine & _
                                  " QTD_PAGUE = " & iPague & vbNewLine
            Else
                ' This branch has no quantity filter, so all tiers of the product go together.
                DeletePromoProd = " DELETE TB_PROMO_PRODUTO " & _
                                  " WHERE " & _
                                  " COD_PRODUTO = '" & Literal(sCodProd) & "' AND " & _
                                  " COD_PROMOCAO = '" & Literal(sCodPromo) & "' " & vbNewLine
            End If
            ' @MAX must already be declared when bDeclare is False, or the next SELECT fails.
            If bDeclare Then
                DeletePromoProd &= " DECLARE @MAX INT " & vbNewLine
            End If
            ' Same sequence rule as DeleteLinha: the next IDE_SEQFIS is one above the highest for
            ' this promotion, store and flag 'M', starting at 1.
            DeletePromoProd &= " SELECT @MAX = (SELECT ISNULL(MAX(IDE_SEQFIS),0) + 1 " & _
                                " FROM TB_DELETADO " & _
                               " WHERE " & _
                               "	COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                               "	COD_LOJA = '" & Literal(sCodLoja) & "' AND " & _
                               "	FLG_DELETADO = 'M')" & vbNewLine
            '----------------Insere Tabela Deleção------------
            If iCompra > 0 Then
                ' The tier is stored in COD_AUXILIAR_1 as compra;pague; with a trailing semicolon,
                ' so 3 and 2 become '3;2;'. A matching marker dated on or after sDtFatat is
                ' reused, and only its DTA_DOWN is cleared back to NULL. Older markers do not
                ' count, so in that case a new row is inserted with the next @MAX.
                DeletePromoProd &= " IF NOT EXISTS ( " & _
                                      "SELECT " & _
                                      "COD_DELETADO " & _
                                      "FROM TB_DELETADO " & _
                                      " WHERE " & _
                                      " FLG_DELETADO = 'M' AND " & _
                                      " COD_AUXILIAR = '" & Literal(sCodProd) & "' AND " & _
                                      " COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                                      " COD_AUXILIAR_1 = '" & iCompra & ";" & iPague & ";' AND " & _
                                      " COD_LOJA = '" & Literal(sCodLoja) & "' AND " & _
                                      " DTA_DELETADO >= '" & Literal(sDtFatat) & "') " & vbNewLine & _
                                  " BEGIN " & vbNewLine & _
                                  "          INSERT INTO TB_DELETADO( " & vbNewLine & _
                                  "                      COD_DELETADO, " & vbNewLine & _
                                  "                      FLG_DELETADO, " & vbNewLine & _
                                  "                      IDE_SEQFIS, " & vbNewLine & _
                                  "                      COD_LOJA, " & vbNewLine & _
                                  "                      COD_AUXILIAR, " & vbNewLine & _
                                  "                      COD_AUXILIAR_1," & vbNewLine & _
                                  "                      DTA_DELETADO) " & vbNewLine & _
                                  "                         VALUES( " & vbNewLine & _
                                  "                      '" & Literal(sCodPromo) & "', " & vbNewLine & _
                                  "                      'M', " & vbNewLine & _
                                  "                      @MAX, " & vbNewLine & _
                                  "                      '" & Literal(sCodLoja) & "', " & vbNewLine & _
                                  "                      '" & Literal(sCodProd) & "', " & vbNewLine & _
                                  "                      '" & iCompra & ";" & iPague & ";'," & vbNewLine & _
                                  "                      GETDATE()) " & vbNewLine & _
                                  " END " & vbNewLine & _
                                  " ELSE " & vbNewLine & _
                                  " BEGIN " & vbNewLine & _
                                  "        UPDATE TB_DELETADO SET " & vbNewLine & _
                                  "        DTA_DOWN = NULL " & vbNewLine & _
                                  "        WHERE " & _
                                  "        FLG_DELETADO = 'M' AND " & _
                                  "        COD_AUXILIAR = '" & Literal(sCodProd) & "' AND " & _
                                  "        COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                                  "        COD_AUXILIAR_1 = '" & iCompra & ";" & iPague & ";' AND " & _
                                  "        COD_LOJA = '" & Literal(sCodLoja) & "' AND " & _
                                  "        DTA_DELETADO >= '" & Literal(sDtFatat) & "'" & vbNewLine & _
                                  " END " & vbNewLine
                '---------------------------------------------------
            Else
                ' Same insert-or-clear logic without COD_AUXILIAR_1. The check therefore matches a
                ' product marker whatever tier text it carries, and the new row leaves
                ' COD_AUXILIAR_1 unset.
                DeletePromoProd &= " IF NOT EXISTS ( " & _
                                    "SELECT " & _
                                    "COD_DELETADO " & _
                                    "FROM TB_DELETADO " & _
                                    " WHERE " & _
                                    " FLG_DELETADO = 'M' AND " & _
                                    " COD_AUXILIAR = '" & Literal(sCodProd) & "' AND " & _
                                    " COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                                    " COD_LOJA = '" & Literal(sCodLoja) & "' AND " & _
                                    " DTA_DELETADO >= '" & Literal(sDtFatat) & "') " & vbNewLine & _
                            " BEGIN " & vbNewLine & _
                            "          INSERT INTO TB_DELETADO( " & vbNewLine & _
                            "                      COD_DELETADO, " & vbNewLine & _
                            "                      FLG_DELETADO, " & vbNewLine & _
                            "                      IDE_SEQFIS, " & vbNewLine & _
                            "                      COD_LOJA, " & vbNewLine & _
                            "                      COD_AUXILIAR, " & vbNewLine & _
                            "                      DTA_DELETADO) " & vbNewLine & _
                            "                         VALUES( " & vbNewLine & _
                            "                      '" & Literal(sCodPromo) & "', " & vbNewLine & _
                            "                      'M', " & vbNewLine & _
                            "                      @MAX, " & vbNewLine & _
                            "                      '" & Literal(sCodLoja) & "', " & vbNewLine & _
                            "                      '" & Literal(sCodProd) & "', " & vbNewLine & _
                            "                      GETDATE()) " & vbNewLine & _
                            " END " & vbNewLine & _
                            " ELSE " & vbNewLine & _
                            " BEGIN " & vbNewLine & _
                            "        UPDATE TB_DELETADO SET " & vbNewLine & _
                            "        DTA_DOWN = NULL " & vbNewLine & _
                            "        WHERE " & _
                            "        FLG_DELETADO = 'M' AND " & _
                            "        COD_AUXILIAR = '" & Literal(sCodProd) & "' AND " & _
                            "        COD_DELETADO = '" & Literal(sCodPromo) & "' AND " & _
                            "        COD_LOJA = '" & Literal(sCodLoja) & "' AND " & _
                            "        DTA_DELETADO >= '" & Literal(sDtFatat) & "'" & vbNewLine & _
                            " END " & vbNewLine
            End If
            '-----------------------------------------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' Any failure while building the text yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Removes a promotion from one store. If other stores still use the promotion, only the link
    ''' is dropped. If this store was its only link, the whole promotion is removed. A store-level
    ''' marker is written in both cases.
    ''' </summary>
    Public Shared Function DeletaLoja(ByVal sCodPromo As String, ByVal sCodLoja As String) As String
        Try
            ' First case: the promotion has more than one store link, for example stores 01 and
            ' 02. Only the link for sCodLoja is deleted and all other data stays.
            DeletaLoja = " If (Select COUNT(*) FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '" & Literal(sCodPromo) & "') > 1 " & vbNewLine & _
                         " BEGIN " & vbNewLine
            ' The DELETE has no line break after it, but the space before END keeps the statements
            ' apart.
            DeletaLoja &= " DELETE TB_PROMO_LOJA WHERE COD_PROMOCAO = '" & Literal(sCodPromo) & "' AND COD_LOJA = '" & Literal(sCodLoja) & "' "
            DeletaLoja &= " END " & vbNewLine & _
                              " ELSE " & vbNewLine & _
                              " BEGIN " & vbNewLine
            ' Second case: one link or none. The cascade runs only if that single link belongs to
            ' sCodLoja. A promotion linked only to another store gets a count of 0 here, so
            ' nothing is deleted, yet the marker below is still written.
            DeletaLoja &= " IF (SELECT COUNT(*) FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '" & Literal(sCodPromo) & "' AND COD_LOJA = '" & Literal(sCodLoja) & "') = 1 " & vbNewLine & _
                           " BEGIN " & vbNewLine
            ' The cascade works on @CODPROMOCAO, not on sCodPromo, so it removes whatever
            ' promotion the caller binds to that parameter. It clears store links, products and
            ' lines first, then the TB_EMPRESAS row that points to the promotion for this store,
            ' and finally TB_PROMOCAO itself.
            DeletaLoja &= " DELETE  TB_PROMO_LOJA " & _
                           " WHERE " & _
                           " COD_PROMOCAO = @CODPROMOCAO " & vbNewLine & _
                           " DELETE  TB_PROMO_PRODUTO " & _
                           " WHERE " & _
                           " COD_PROMOCAO = @CODPROMOCAO " & vbNewLine & _
                           " DELETE  TB_PROMO_LINHA " & _
                           " WHERE " & _
                           " COD_PROMOCAO = @CODPROMOCAO " & vbNewLine & _
                           " DELETE  TB_EMPRESAS " & _
                           " WHERE " & _
                           " COD_TABELA_PADRAO = @CODPROMOCAO AND " & _
                           " COD_LOJA = '" & Literal(sCodLoja) & "'" & vbNewLine & _
                           " DELETE  TB_PROMOCAO " & _
                           " WHERE " & _
                           " COD_PROMOCAO = @CODPROMOCAO " & vbNewLine
            ' Closes the inner IF on the single link.
            DeletaLoja &= " END " & vbNewLine
            ' Closes the outer ELSE, so the INSERT below runs whichever branch was taken.
            DeletaLoja &= " END " & vbNewLine
            ' This marker has IDE_SEQFIS 0 and no COD_AUXILIAR, and it is not guarded by an
            ' existence check. Each call therefore adds one more row for the promotion and store.
            DeletaLoja &= "           INSERT INTO TB_DELETADO( " & vbNewLine & _
                              "                      COD_DELETADO, " & vbNewLine & _
                              "                      FLG_DELETADO, " & vbNewLine & _
                              "                      IDE_SEQFIS, " & vbNewLine & _
                              "                      COD_LOJA, " & vbNewLine & _
                              "                      DTA_DELETADO) " & vbNewLine & _
                              "                         VALUES( " & vbNewLine & _
                              "                      '" & Literal(sCodPromo) & "', " & vbNewLine & _
                              "                      'M', " & vbNewLine & _
                              "                      0, " & vbNewLine & _
                              "                      '" & Literal(sCodLoja) & "'," & vbNewLine & _
                              "                      GETDATE()) " & vbNewLine
        Catch ex As Exception
            ' An exception here yields an empty string.
            Return String.Empty
        End Try
    End Function


    Public Shared Function DeletaMultiloja(ByRef sCodLoja As String) As String
        Try
            ' The statements are joined with spaces on one line, which T-SQL accepts. Only the
            ' TB_PROMO_LOJA and TB_EMPRESAS deletes filter by store; products, lines and the
            ' TB_PROMOCAO row are removed for the promotion as a whole. The marker that follows
            ' takes its COD_DELETADO from @CODPROMOCAO too.
            DeletaMultiloja = " DELETE  TB_PROMO_LOJA " & _
                              " WHERE " & _
                              " COD_PROMOCAO = @CODPROMOCAO AND " & _
                              " COD_LOJA = '" & Literal(sCodLoja) & "' " & _
                              " DELETE  TB_PROMO_PRODUTO " & _
                              " WHERE " & _
                              " COD_PROMOCAO = @CODPROMOCAO " & _
                              " DELETE  TB_PROMO_LINHA " & _
                              " WHERE " & _
                              " COD_PROMOCAO = @CODPROMOCAO " & _
                              " DELETE  TB_EMPRESAS " & _
                              " WHERE " & _
                              " COD_TABELA_PADRAO = @CODPROMOCAO AND " & _
                              " COD_LOJA = '" & Literal(sCodLoja) & "' " & _
                              " DELETE  TB_PROMOCAO " & _
                              " WHERE " & _
                              " COD_PROMOCAO = @CODPROMOCAO " & vbNewLine
            '----------------Insere Tabela Deleção------------
            DeletaMultiloja &= "          INSERT INTO TB_DELETADO( " & vbNewLine & _
                              "                      COD_DELETADO, " & vbNewLine & _
                              "                      FLG_DELETADO, " & vbNewLine & _
                              "                      IDE_SEQFIS, " & vbNewLine & _
                              "                      COD_LOJA, " & vbNewLine & _
                              "                      DTA_DELETADO) " & vbNewLine & _
                              "                         VALUES( " & vbNewLine & _
                              "                      @CODPROMOCAO, " & vbNewLine & _
                              "                      'M', " & vbNewLine & _
                              "                      0, " & vbNewLine & _
                              "                      '" & Literal(sCodLoja) & "'," & vbNewLine & _
                              "                      GETDATE()) " & vbNewLine
            '-------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' An exception here yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists every store code in TB_EMPRESAS, unfiltered and unordered.
    ''' </summary>
    Public Shared Function Empresas() As String
        Try
            Empresas = "SELECT COD_LOJA " & _
                        "FROM TB_EMPRESAS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a line with its discount into a promotion, or updates status and discount if the
    ''' line is already there. The function has no As clause, so it returns Object, which holds the
    ''' built string or String.Empty.
    ''' </summary>
    Public Shared Function InsertLinha(ByVal sCodPromocao As String, ByVal sCodLinha As String, _
                                         ByVal sStatus As String, ByVal dDesconto As String)
        Try
            ' The discount arrives as text. A comma decimal separator becomes a dot, so "12,5"
            ' becomes "12.5". Text with both separators, such as "1.234,5", becomes "1.234.5".
            Dim sDesconto As String = dDesconto.ToString.Replace(",", ".")
            ' The parse result is thrown away; the call only checks the text. A value that is not
            ' an invariant-culture number, such as "1.234.5" or "abc", throws, the handler returns
            ' an empty string, and unchecked text never reaches the SQL, where sDesconto is
            ' written without quotes.
            Decimal.Parse(sDesconto, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture)
            ' The key is promotion plus line code. A missing pair is inserted; an existing pair is
            ' updated, so calling twice leaves one row.
            InsertLinha = " IF NOT EXISTS(" & _
                           "SELECT COD_LINHA_PRODUTO FROM TB_PROMO_LINHA WHERE " & _
                           "COD_PROMOCAO = '" & Literal(sCodPromocao) & "' AND " & _
                           "COD_LINHA_PRODUTO = '" & Literal(sCodLinha) & "') " & vbNewLine & _
                           " BEGIN " & vbNewLine
            ' NRO_DESCONTO gets the checked number with no quotes; the other values are quoted
            ' text.
            InsertLinha &= " INSERT INTO TB_PROMO_LINHA ( " & vbNewLine & _
                         " COD_PROMOCAO, " & vbNewLine & _
                         " COD_LINHA_PRODUTO, " & vbNewLine & _
                         " STATUS_PRODUTO, " & vbNewLine & _
                         " NRO_DESCONTO, " & vbNewLine & _
                         " DTA_ULT_ALTERACAO) " & vbNewLine & _
                         " VALUES( " & vbNewLine & _
                         "'" & Literal(sCodPromocao) & "'," & vbNewLine & _
                         "'" & Literal(sCodLinha) & "'," & vbNewLine & _
                         "'" & Literal(sStatus) & "'," & vbNewLine & _
                         sDesconto & ", " & vbNewLine & _
                         " GETDATE())" & vbNewLine
            InsertLinha &= " END " & vbNewLine
            ' The update branch changes only STATUS_PRODUTO, NRO_DESCONTO and DTA_ULT_ALTERACAO
            ' and keeps the row's codes.
            InsertLinha &= " ELSE " & vbNewLine & _
                        " BEGIN " & vbNewLine
            InsertLinha &= " UPDATE TB_PROMO_LINHA SET " & vbNewLine & _
            " STATUS_PRODUTO = '" & Literal(sStatus) & "', " & vbNewLine & _
            " NRO_DESCONTO = " & sDesconto & ", " & vbNewLine & _
            " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " COD_PROMOCAO = '" & Literal(sCodPromocao) & "' AND " & vbNewLine & _
            " COD_LINHA_PRODUTO = '" & Literal(sCodLinha) & "' " & vbNewLine
            InsertLinha &= " END " & vbNewLine
        Catch ex As Exception
            ' This also catches the FormatException from the discount check.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a plain INSERT of one product tier into a promotion. Unlike UpdateProdPromocao it
    ''' does not check for an existing row first.
    ''' </summary>
    Public Shared Function InsertProdPromocao(ByVal sCodProduto As String, ByVal sCodPromo As String, _
                                              ByVal dDesconto As Decimal, ByVal dVlrFinal As Decimal, _
                                              ByVal sStatus As String, ByVal iPague As Integer, _
                                              ByVal iCompre As Integer) As String
        Try
            ' Decimal.ToString uses the current culture, so a comma separator is swapped for a dot
            ' and SQL sees 10.50, not 10,50. iPague and iCompre are written quoted, as text
            ' literals. Their order matches the column list: QTD_PAGUE first, then QTD_COMPRE.
            InsertProdPromocao = " INSERT INTO TB_PROMO_PRODUTO( " & _
                                 " COD_PRODUTO,                  " & _
                                 " COD_PROMOCAO,                 " & _
                                 " NRO_DESCONTO,                 " & _
                                 " VLR_FINAL,                    " & _
                                 " STATUS_PRODUTO,               " & _
                                 " QTD_PAGUE,                    " & _
                                 " QTD_COMPRE,                   " & _
                                 " DTA_ULT_ALTERACAO)            " & _
                                 " VALUES(                      " & _
                                 " '" & Literal(sCodProduto) & "',        " & _
                                 " '" & Literal(sCodPromo) & "',          " & _
                                 " " & dDesconto.ToString.Replace(",", ".") & ", " & _
                                 dVlrFinal.ToString.Replace(",", ".") & ", " & _
                                 "'" & Literal(sStatus) & "',            " & _
                                 " '" & iPague & "',             " & _
                                 " '" & iCompre & "',            " & _
                                 " GETDATE())                    " & _
                                 " "
        Catch ex As Exception
            ' Any exception yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the INSERT for a new promotion header. Dates come in as strings and are written
    ''' quoted as given. FLAG_ECOMMERCE is derived from sCODECOMMERCE, not passed in.
    ''' </summary>
    Public Shared Function InsertPromo(ByVal sCODPROMOCAO As String, ByVal sDSCPROMOCAO As String, _
                                       ByVal sDTAFIMVAL As String, ByVal sDTAINIVAL As String, _
                                       ByVal sSTATUSPROMOCAO As String, ByVal sFLAGTABELA As String, _
                                       ByVal sFLAGIDENTIFICA As String, ByVal sFLAGCRM As String, _
                                       ByVal sFLAGCLI As String, _
                                       ByVal sFLAGPROMOCAO As String, ByVal sFLAGSHARE As String, _
                                       ByVal dPERINDICE As Decimal, ByVal sCODECOMMERCE As String) As String
        Try
            ' FLAG_ECOMMERCE is 'S' for a non-empty e-commerce code and 'N' otherwise. Visual
            ' Basic string comparison treats Nothing like an empty string, so Nothing also gives
            ' 'N', and Literal then writes ''. PER_INDICE uses the same comma-to-dot swap as the
            ' other decimals.
            InsertPromo = " INSERT INTO TB_PROMOCAO( " & _
                     " COD_PROMOCAO, " & _
                     " DSC_PROMOCAO, " & _
                     " DTA_FIMVAL, " & _
                     " DTA_INIVAL, " & _
                     " STATUS_PROMOCAO, " & _
                     " FLAG_TABELA, " & _
                     " FLAG_IDENTIFICA, " & _
                     " FLAG_CRM, " & _
                     " FLAG_CLI, " & _
                     " DTA_ULT_ALTERACAO, " & _
                     " FLAG_PROMOCAO, " & _
                     " FLAG_SHARE, " & _
                     " PER_INDICE, " & _
                     " FLAG_ECOMMERCE, " & _
                     " COD_ECOMMERCE) " & _
                     " VALUES( " & _
                     " '" & Literal(sCODPROMOCAO) & "', " & _
                     " '" & Literal(sDSCPROMOCAO) & "', " & _
                     " '" & Literal(sDTAFIMVAL) & "', " & _
                     " '" & Literal(sDTAINIVAL) & "', " & _
                     " '" & Literal(sSTATUSPROMOCAO) & "', " & _
                     " '" & Literal(sFLAGTABELA) & "', " & _
                     " '" & Literal(sFLAGIDENTIFICA) & "', " & _
                     " '" & Literal(sFLAGCRM) & "', " & _
                     " '" & Literal(sFLAGCLI) & "', " & _
                     " GETDATE(), " & _
                     " '" & Literal(sFLAGPROMOCAO) & "', " & _
                     " '" & Literal(sFLAGSHARE) & "'," & _
                     " " & dPERINDICE.ToString.Replace(",", ".") & ", " & _
                     " '" & If(sCODECOMMERCE <> String.Empty, "S", "N") & "', " & _
                     " '" & Literal(sCODECOMMERCE) & "' " & _
                     ")"
        Catch ex As Exception
            ' Any exception yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Links a promotion to one store. No existence check is made, so repeated calls issue repeated
    ''' inserts.
    ''' </summary>
    Public Shared Function InsertPromoLoja(ByVal sCodLoja As String, ByVal sCodPromo As String) As String

        Try
            InsertPromoLoja = " INSERT INTO TB_PROMO_LOJA( " & _
                                  " COD_LOJA, " & _
                                  " COD_PROMOCAO, " & _
                                  " DTA_ULT_ALTERACAO) " & _
                                  " VALUES( " & _
                                  " '" & Literal(sCodLoja) & "', " & _
                                  " '" & Literal(sCodPromo) & "', " & _
                                  " GETDATE())" & _
                                  ""
        Catch ex As Exception
            ' Any exception yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Looks up product lines either by description prefix or by exact code, depending on
    ''' bDescricao.
    ''' </summary>
    Public Shared Function Linha(ByVal bDescricao As Boolean, ByVal sLinha As String) As String
        Try
            Linha = " SELECT " & vbNewLine & _
                    " COD_LINHA_PRODUTO, " & vbNewLine & _
                    " DSC_LINHA_PRODUTO " & vbNewLine & _
                    " FROM TB_LINHA_PRODUTO " & vbNewLine & _
                    " WHERE " & vbNewLine
            ' The description search is a prefix match, so "ANT" becomes LIKE 'ANT%'. Literal
            ' doubles only quotes, so % or _ typed by the user still act as LIKE wildcards.
            If bDescricao Then
                Linha &= " DSC_LINHA_PRODUTO LIKE '" & Literal(sLinha) & "%' "
            Else
                ' The code search needs an exact match and returns at most the rows with that
                ' code.
                Linha &= " COD_LINHA_PRODUTO = '" & Literal(sLinha) & "' "
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Linha_Promocao() As String
        Try
            Linha_Promocao = " SELECT " & _
                            " TB_PROMO_LINHA.COD_LINHA_PRODUTO, " & _
                            " TB_PROMO_LINHA.COD_PROMOCAO, " & _
                            " ISNULL(TB_PROMO_LINHA.NRO_DESCONTO,0) AS NRO_DESCONTO, " & _
                            " TB_PROMO_LINHA.STATUS_PRODUTO, " & _
                            " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO " & _
                            " FROM TB_PROMO_LINHA  " & _
                            " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & _
                            " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PROMO_LINHA.COD_LINHA_PRODUTO " & _
                            " WHERE " & _
                            " TB_PROMO_LINHA.COD_PROMOCAO = @CODPROMOCAO " & _
                            " ORDER BY DSC_LINHA_PRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Produto(ByVal sCodProduto As String, Optional ByVal bAlternativo As Boolean = False) As String
        Try
            Produto = " SELECT " & _
                    " TB_PRODUTO_BASICO.COD_PRODUTO, " & _
                    " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM, 0) AS PER_MARGEM, " & _
                    " TB_FABRICANTE.DSC_FANTASIA ," & _
                    " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & _
                    " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & _
                    " TB_ATRIBUTO_2.DSC_ATRIBUTO_2 " & _
                    " FROM TB_PRODUTO_BASICO " & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & _
                    " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & _
                    " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                    " TB_PRODUTO_BASICO.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE " & _
                    " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & _
                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_1=TB_ATRIBUTO_1.COD_ATRIBUTO_1 " & _
                    " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & _
                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_2=TB_ATRIBUTO_2.COD_ATRIBUTO_2 " & _
                    " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & _
                    " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO=TB_LINHA_PRODUTO.COD_LINHA_PRODUTO "

            ' The alternative-code join matches on both product and store, so the alternative code
            ' is resolved per store.
            If bAlternativo Then
                Produto &= " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO " & _
                           " ON " & _
                           " TB_PRODUTO_BASICO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " & _
                           " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA " & _
                           " "
            End If

            ' Filtering on TB_PRODUTO_ESTOQUE columns drops products that have no stock row for
            ' @CODLOJA, even though that table is outer-joined. Only status 'A' rows remain.
            Produto &= " WHERE " & _
                      " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA AND" & _
                      " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO='A' AND"
            ' When objAUX.TestNumero accepts the trimmed text, the search is an exact code match.
            ' Any other text becomes a description prefix search.
            If objAUX.TestNumero(Trim(sCodProduto)) Then
                If bAlternativo Then
                    ' This branch needs the alternative join added above. Without it,
                    ' TB_CODIGO_ALTERNATIVO would be unknown in the WHERE clause.
                    Produto &= " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & Literal(Trim(sCodProduto)) & "' "
                Else
                    Produto &= " TB_PRODUTO_BASICO.COD_PRODUTO = '" & Literal(Trim(sCodProduto)) & "' "
                End If
            Else
                ' Text that is not accepted as a number searches descriptions, for example "DIP"
                ' gives LIKE 'DIP%'. bAlternativo only adds the join in this case.
                Produto &= " DSC_PRODUTO LIKE '" & Literal(Trim(sCodProduto)) & "%' "
            End If
            ' The ORDER BY is appended in every case, so the WHERE text above must end without a
            ' trailing AND.
            Produto &= " ORDER BY DSC_PRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Produto_Promocao() As String
        Try
            ' The stock join carries the store condition inside ON, not in WHERE, so promotion
            ' products without stock in that store still appear, with their figures read as 0.
            ' Sorting by description and then QTD_COMPRE keeps the tiers of one product together
            ' in rising buy quantity.
            Produto_Promocao = " SELECT " & _
                               " TB_PROMO_PRODUTO.COD_PRODUTO, " & _
                               " TB_PROMO_PRODUTO.COD_PROMOCAO, " & _
                               " ISNULL(TB_PROMO_PRODUTO.NRO_DESCONTO,0) AS NRO_DESCONTO, " & _
                               " ISNULL(TB_PROMO_PRODUTO.VLR_FINAL,0) AS VLR_FINAL, " & _
                               " TB_PROMO_PRODUTO.STATUS_PRODUTO, " & _
                               " TB_PROMO_PRODUTO.DTA_ULT_ALTERACAO, " & _
                               " " & _
                               " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
                               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & _
                               " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & _
                               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & _
                               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & _
                               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & _
                               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & _
                               " TB_FABRICANTE.DSC_FANTASIA, " & _
                               " " & _
                               " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & _
                               " " & _
                               " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & _
                               " " & _
                               " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & _
                               " " & _
                               " ISNULL(TB_PROMO_PRODUTO.QTD_PAGUE,0) AS QTD_PAGUE, " & _
                               " ISNULL(TB_PROMO_PRODUTO.QTD_COMPRE,0) AS QTD_COMPRE " & _
                               " FROM TB_PROMO_PRODUTO  " & _
                               " LEFT OUTER JOIN TB_PROMOCAO ON " & _
                               " TB_PROMOCAO.COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO " & _
                               " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & _
                               " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO " & _
                               " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                               " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & _
                               " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & _
                               " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO AND " & _
                               " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & _
                               " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & _
                               " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & _
                               " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & _
                               " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & _
                               " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & _
                               " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & _
                               " WHERE " & _
                               " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMOCAO " & _
                               " ORDER BY DSC_PRODUTO, QTD_COMPRE "
        Catch ex As Exception
            ' Any exception yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Searches promotion headers. A non-blank sPesquisa is matched exactly against the code. Blank
    ''' input gives LIKE '%', which lists every promotion with a non-null description. Code '0' is
    ''' always left out.
    ''' </summary>
    Public Shared Function Promo(ByVal sPesquisa As String, Optional ByVal bTodas As Boolean = False) As String
        ' The WHERE text is built separately because, when a store filter is needed, the
        ' TB_PROMO_LOJA join must be appended to the SELECT before the WHERE clause.
        Dim Where As String = String.Empty
        Try
            ' QTA_LOJA counts the store links of each promotion with a correlated subquery,
            ' independent of any join added below.
            Promo = " SELECT " & _
                  " TB_PROMOCAO.COD_PROMOCAO, " & _
                  " DSC_PROMOCAO, " & _
                  " DTA_FIMVAL, " & _
                  " DTA_INIVAL, " & _
                  " ISNULL(STATUS_PROMOCAO,'') AS STATUS_PROMOCAO, " & _
                  " FLAG_TABELA, " & _
                  " FLAG_IDENTIFICA, " & _
                  " FLAG_CRM, " & _
                  " FLAG_CLI, " & _
                  " TB_PROMOCAO.DTA_ULT_ALTERACAO, " & _
                  " FLAG_PROMOCAO, " & _
                  " FLAG_SHARE, " & _
                  " ISNULL(PER_INDICE,0) AS PER_INDICE, " & _
                  " (SELECT COUNT(*) FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO) AS QTA_LOJA, " & _
                  " FLAG_ECOMMERCE, " & _
                  " ISNULL(COD_ECOMMERCE, '') AS COD_ECOMMERCE " & _
                  " FROM TB_PROMOCAO "

            Where &= " WHERE " & _
                      " TB_PROMOCAO.COD_PROMOCAO <> '0' " & vbNewLine
            ' Only a blank or all-space sPesquisa reaches the LIKE branch, so that branch always
            ' searches with just '%'.
            If Trim(sPesquisa) <> String.Empty Then
                Where &= " And " & _
                      " TB_PROMOCAO.COD_PROMOCAO = '" & Literal(Trim(sPesquisa)) & "'"
            Else
                Where &= " AND " & _
                          " DSC_PROMOCAO like '" & Literal(Trim(sPesquisa)) & "%'"
            End If
            ' When the shared multistore flag is off, store links are joined. Unless bTodas is
            ' set, the result is then limited to promotions shared with 'M', or marked 'L' and
            ' linked to the shared current store code. With the flag on, no store filter applies.
            If Not Almevik.ProPublicas.bMultiloja Then
                Promo &= " LEFT OUTER JOIN TB_PROMO_LOJA ON " & _
                          " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO "
                If Not bTodas Then
                    Where &= " AND (FLAG_SHARE = 'M' OR " & _
                         " (FLAG_SHARE = 'L' AND " & _
                         " TB_PROMO_LOJA.COD_LOJA = '" & Literal(Almevik.ProPublicas.sCodLoja) & "' " & _
                         ")) "
                End If
            End If
            ' The WHERE text is appended only after any join, which keeps the clauses in valid
            ' order.
            Promo &= Where
            Promo &= " ORDER BY STATUS_PROMOCAO, DSC_PROMOCAO "
        Catch ex As Exception
            ' Any exception yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the alphabetically first client's trade name among the clients tied to the
    ''' promotion, or no row if there are none.
    ''' </summary>
    Public Shared Function Promo_Cliente(ByVal sCodPromo As String) As String
        Try
            Promo_Cliente = "SELECT TOP 1 NOME_FANTASIA AS CLIENTE FROM TB_CLIENTE WHERE COD_PROMOCAO='" & Literal(sCodPromo) & "' ORDER BY NOME_FANTASIA"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    Public Shared Function PromoLoja() As String
        Try
            PromoLoja = " SELECT " & _
                       " TB_PROMO_LOJA.COD_PROMOCAO, " & _
                       " TB_EMPRESAS.COD_LOJA, " & _
                       " TB_EMPRESAS.DSC_LOJA " & _
                       " FROM TB_PROMO_LOJA " & _
                       " LEFT OUTER JOIN TB_EMPRESAS ON " & _
                       " TB_EMPRESAS.COD_LOJA = TB_PROMO_LOJA.COD_LOJA " & _
                       " WHERE " & _
                       " COD_PROMOCAO = @CODPROMOCAO" & _
                       " ORDER BY DSC_LOJA "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists quantity-type promotions, those with FLAG_TABELA 'Q', that apply to one store. Unlike
    ''' the other builders it has no Try block, so any exception reaches the caller.
    ''' </summary>
    Public Shared Function PromoQtd(ByVal sCodLoja As String) As String
        Dim Sel As String
        ' A promotion qualifies when one of its links is the given store or when it is shared with
        ' 'M'. A promotion with no link has NULL COD_LOJA, which ISNULL turns into ''. So an empty
        ' or Nothing store code, which Literal also turns into '', selects promotions without
        ' links. A NULL status is shown as 'E'. A promotion appears once for each matching joined
        ' link row.
        Sel = " SELECT " & vbNewLine & _
            " P.COD_PROMOCAO, " & vbNewLine & _
            " P.DSC_PROMOCAO, " & vbNewLine & _
            " ISNULL(P.STATUS_PROMOCAO, 'E') AS STATUS_PROMOCAO " & vbNewLine & _
            " FROM TB_PROMOCAO P " & vbNewLine & _
            " LEFT OUTER JOIN TB_PROMO_LOJA PL ON " & vbNewLine & _
            " PL.COD_PROMOCAO = P.COD_PROMOCAO " & vbNewLine & _
            " WHERE  " & vbNewLine & _
            " FLAG_TABELA = 'Q' AND " & vbNewLine & _
            " (ISNULL(COD_LOJA,'') = '" & Literal(sCodLoja) & "' OR FLAG_SHARE = 'M') " & vbNewLine
        PromoQtd = Sel
    End Function

    ''' <summary>
    ''' Sets the status and change date of one promotion header.
    ''' </summary>
    Public Shared Function UpdateLoja(ByVal sCodPromo As String, ByVal sStatus As String) As String
        Try
            UpdateLoja = " UPDATE TB_PROMOCAO SET " & vbNewLine & _
                         " STATUS_PROMOCAO = '" & Literal(sStatus) & "'," & vbNewLine & _
                         " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                         " WHERE " & vbNewLine & _
                         " COD_PROMOCAO = '" & Literal(sCodPromo) & "'"
        Catch ex As Exception
            ' This builder rethrows instead of returning an empty string, with "Erro UpdateLoja"
            ' added to the original message.
            Throw New Exception("Erro UpdateLoja" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Upserts a product tier of a promotion. iPagueAnt and iCompreAnt give the tier to change, and
    ''' the new tier values replace them.
    ''' </summary>
    Public Shared Function UpdateProdPromocao(ByVal dDesconto As Decimal, ByVal dVlrFinal As Decimal, ByVal sStaus As String, _
                                        ByVal sCodProd As String, ByVal sCodPromo As String, _
                                              Optional ByVal iPague As Integer = 0, _
                                              Optional ByVal iCompre As Integer = 0, _
                                              Optional ByVal iPagueAnt As Integer = 0, _
                                              Optional ByVal iCompreAnt As Integer = 0) As String
        Try
            ' The existence check uses only product and promotion. If the product exists under
            ' some other tier but no row matches the previous quantities, the UPDATE changes
            ' nothing and no INSERT happens.
            UpdateProdPromocao = "IF EXISTS(" & _
                                "SELECT COD_PRODUTO FROM TB_PROMO_PRODUTO " & _
                                " WHERE " & _
                                " COD_PRODUTO = '" & Literal(sCodProd) & "' AND " & _
                                " COD_PROMOCAO = '" & Literal(sCodPromo) & "' " & _
                                ")" & vbNewLine & _
                                "BEGIN" & vbNewLine
            ' With iPague 0, every tier row of the product in the promotion is overwritten with
            ' the same values, including QTD_PAGUE 0 and the given iCompre.
            If iPague = 0 Then
                UpdateProdPromocao &= " UPDATE TB_PROMO_PRODUTO SET " & _
                                      " NRO_DESCONTO = " & dDesconto.ToString.Replace(",", ".") & "," & _
                                      " VLR_FINAL = " & dVlrFinal.ToString.Replace(",", ".") & "," & _
                                      " STATUS_PRODUTO = '" & Literal(sStaus) & "', " & _
                                      " QTD_PAGUE='" & iPague & "', " & _
                                      " QTD_COMPRE ='" & iCompre & "'," & _
                                      " DTA_ULT_ALTERACAO = GETDATE() " & _
                                      "  WHERE " & _
                                      "                          COD_PRODUTO = '" & Literal(sCodProd) & "' AND " & _
                                      " COD_PROMOCAO = '" & Literal(sCodPromo) & "'"
            Else
                ' With a tier, only the row holding the previous quantities is changed. For
                ' example, turning buy-3-pay-2 into buy-4-pay-3 passes iPague 3, iCompre 4,
                ' iPagueAnt 2 and iCompreAnt 3.
                UpdateProdPromocao &= " UPDATE TB_PROMO_PRODUTO SET " & _
                                      " NRO_DESCONTO = " & dDesconto.ToString.Replace(",", ".") & "," & _
                                      " VLR_FINAL = " & dVlrFinal.ToString.Replace(",", ".") & "," & _
                                      " STATUS_PRODUTO = '" & Literal(sStaus) & "', " & _
                                      " QTD_PAGUE='" & iPague & "', " & _
                                      " QTD_COMPRE ='" & iCompre & "'," & _
                                      " DTA_ULT_ALTERACAO = GETDATE() " & _
                                      "  WHERE " & _
                                      "                          COD_PRODUTO = '" & Literal(sCodProd) & "' AND " & _
                                      " COD_PROMOCAO = '" & Literal(sCodPromo) & "' AND " & _
                                      " QTD_PAGUE='" & iPagueAnt & "' AND " & _
                                      " QTD_COMPRE ='" & iCompreAnt & "' "
            End If
            UpdateProdPromocao &= " END " & vbNewLine & _
                                  " ELSE " & vbNewLine & _
                                  " BEGIN " & vbNewLine
            ' A new row is always written with status 'A', whatever sStaus holds. Its quantities
            ' are quoted text as in InsertProdPromocao.
            UpdateProdPromocao &= " INSERT INTO TB_PROMO_PRODUTO( " & vbNewLine & _
                                  " COD_PRODUTO, " & vbNewLine & _
                                  " COD_PROMOCAO, " & vbNewLine & _
                                  " NRO_DESCONTO, " & vbNewLine & _
                                  " VLR_FINAL, " & vbNewLine & _
                                  " STATUS_PRODUTO, " & vbNewLine & _
                                  " QTD_PAGUE, " & vbNewLine & _
                                  " QTD_COMPRE, " & vbNewLine & _
                                  " DTA_ULT_ALTERACAO)" & vbNewLine & _
                                  " VALUES( " & vbNewLine & _
                                  "'" & Literal(sCodProd) & "', " & vbNewLine & _
                                  "'" & Literal(sCodPromo) & "'," & vbNewLine & _
                                  dDesconto.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                  dVlrFinal.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                  "'A',             " & vbNewLine & _
                                  "'" & iPague & "', " & vbNewLine & _
                                  "'" & iCompre & "'," & vbNewLine & _
                                  "GETDATE()) " & vbNewLine
            UpdateProdPromocao &= " END " & vbNewLine
        Catch ex As Exception
            ' Any exception yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds an UPDATE of a promotion header, chosen by sTipo without regard to case. 'A' rewrites
    ''' all editable fields; 'B' only refreshes the change date.
    ''' </summary>
    Public Shared Function UpdatePromo(ByVal sTipo As String, ByVal sCODPROMOCAO As String, ByVal sDSCPROMOCAO As String, _
                           ByVal sDTAFIMVAL As String, ByVal sDTAINIVAL As String, _
                           ByVal sSTATUSPROMOCAO As String, ByVal sFLAGTABELA As String, _
                           ByVal sFLAGIDENTIFICA As String, ByVal sFLAGCRM As String, ByVal sFLAGCLI As String, _
                           ByVal sFLAGPROMOCAO As String, ByVal sFLAGSHARE As String, _
                           ByVal dPERINDICE As Decimal, ByVal sCODECOMMERCE As String) As String

        Try
            ' Any other sTipo leaves this empty string as the result, so an empty string comes
            ' back both for unknown types and for failures.
            UpdatePromo = String.Empty
            ' A Nothing sTipo throws on ToUpper, and the handler returns an empty string.
            Select Case sTipo.ToUpper
                Case "A"
                    ' FLAG_ECOMMERCE follows the same rule as InsertPromo: 'S' only for a
                    ' non-empty e-commerce code.
                    UpdatePromo = " UPDATE TB_PROMOCAO " & _
                            "Set " & _
                                " DSC_PROMOCAO ='" & Literal(sDSCPROMOCAO) & "' , " & _
                                " DTA_FIMVAL ='" & Literal(sDTAFIMVAL) & "' , " & _
                                " DTA_INIVAL ='" & Literal(sDTAINIVAL) & "' , " & _
                                " STATUS_PROMOCAO ='" & Literal(sSTATUSPROMOCAO) & "' , " & _
                                " FLAG_TABELA ='" & Literal(sFLAGTABELA) & "' , " & _
                                " FLAG_IDENTIFICA ='" & Literal(sFLAGIDENTIFICA) & "' , " & _
                                " FLAG_CRM ='" & Literal(sFLAGCRM) & "' , " & _
                                " FLAG_CLI ='" & Literal(sFLAGCLI) & "' , " & _
                                " DTA_ULT_ALTERACAO =GETDATE() , " & _
                                " FLAG_PROMOCAO='" & Literal(sFLAGPROMOCAO) & "',  " & _
                                " FLAG_SHARE='" & Literal(sFLAGSHARE) & "',  " & _
                                " PER_INDICE = " & dPERINDICE.ToString.Replace(",", ".") & ", " & _
                                " FLAG_ECOMMERCE = '" & If(sCODECOMMERCE <> String.Empty, "S", "N") & "', " & _
                                " COD_ECOMMERCE = '" & Literal(sCODECOMMERCE) & "' " & _
                           " WHERE " & _
                           " COD_PROMOCAO = '" & Literal(sCODPROMOCAO) & "' "
                ' Type 'B' only marks the promotion as changed, for example after its products or
                ' stores were edited.
                Case "B"
                    UpdatePromo = " UPDATE TB_PROMOCAO " & _
                        "SET " & _
                            " DTA_ULT_ALTERACAO =GETDATE()  " & _
                            " WHERE " & _
                            " COD_PROMOCAO = '" & Literal(sCODPROMOCAO) & "' "

            End Select

        Catch ex As Exception
            ' Any exception yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the product selection for a store, with stock, demand, cost and tax columns and a
    ''' no-discount starting tier. It can also be narrowed by an expiry month, a sale-date range, a
    ''' promotion code and a number of days without sales, all read from oSel.
    ''' </summary>
    Public Shared Function StringPromo(ByVal oSel As Almevik.ProPublicas.PadraoSelecao) As String
        Dim dDataVenc As Date = Nothing
        ' Converting an empty string to Char() gives an empty array, so Fim starts as an empty
        ' string. It is later filled with the number of days in the expiry month.
        Dim Fim As String = New String(CType(String.Empty, Char()))
        Dim objData As New Auxiliares.Data
        Try
            ' Demand is scaled from daily to period figures by oSel.dDias: a daily 2.5 over 30
            ' days gives 75. The _DIA columns keep the daily value. NRO_DESCONTO 0, buy 1 and pay
            ' 1, with VLR_FINAL equal to the sale price, give each row a neutral starting tier.
            StringPromo = " SELECT " & vbNewLine & _
                    " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbNewLine & _
                    " TB_PRODUTO_BASICO.DSC_PRODUTO," & vbNewLine & _
                    " TB_PRODUTO_BASICO.COD_UNIDADE," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & vbNewLine & _
                    " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO," & vbNewLine & _
                    " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO," & vbNewLine & _
                    " TB_PRODUTO_BASICO.COD_FABRICANTE," & vbNewLine & _
                    " TB_FABRICANTE.DSC_FANTASIA," & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM," & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & oSel.dDias.ToString.Replace(",", ".") & ",0) AS QTA_DEMANDA_CALCULADA," & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & oSel.dDias.ToString.Replace(",", ".") & " ,0) AS QTA_DEMANDA_INFORMADA, " & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA ,0) AS QTA_DEMANDA_CALCULADA_DIA," & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA  ,0) AS QTA_DEMANDA_INFORMADA_DIA, " & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE, " & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA,0) AS QTA_FALTA," & vbNewLine & _
                    " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbNewLine & _
                    " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,  " & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,  " & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbNewLine & _
                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbNewLine & _
                    " TB_ATRIBUTO_1.DSC_ATRIBUTO_1," & vbNewLine & _
                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_2," & vbNewLine & _
                    " TB_ATRIBUTO_2.DSC_ATRIBUTO_2," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_ABCQ," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_RANKQ," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_ABCV," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.CURVA_RANKV," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA," & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO," & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_LOJA," & vbNewLine & _
                    " 0 AS NRO_DESCONTO," & vbNewLine & _
                    " 1 As QTD_COMPRE," & vbNewLine & _
                    " 1 AS QTD_PAGUE," & vbNewLine & _
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VLR_FINAL, " & vbNewLine & _
                    " " & oSel.dDias.ToString.Replace(",", ".") & " AS NRO_DIAS" & vbNewLine & _
                    " FROM TB_PRODUTO_BASICO" & vbNewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbNewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO" & vbNewLine & _
                    " LEFT OUTER JOIN TB_ATRIBUTO_1 ON " & vbNewLine & _
                    " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1" & vbNewLine & _
                    " LEFT OUTER JOIN TB_ATRIBUTO_2 ON " & vbNewLine & _
                    " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2" & vbNewLine & _
                    " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine & _
                    " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE" & vbNewLine & _
                    " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & vbNewLine & _
                    " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO" & vbNewLine & _
                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
                    " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                    " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                    " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine
            'Lote --------------------------------------------------------------------------------------------------------
            If oSel.sVencimento IsNot Nothing AndAlso oSel.sVencimento <> String.Empty Then
                ' sVencimento is read as a year-month prefix. Day 01 is appended to get a date
                ' whose year and month yield the month length. For a 30-day month, Fim becomes 30.
                dDataVenc = objData.SToD(oSel.sVencimento & "01")
                Fim = Date.DaysInMonth(dDataVenc.Year, dDataVenc.Month)

                ' The lot join covers the whole month, from day 01 to the last day at 23:59:59. It
                ' keeps a single lot row per product and store: the three subqueries use the same
                ' filter and ordering, so together they pin the first active lot by expiry, lot
                ' number and movement. sVencimento shorter than six characters makes Substring
                ' throw, and the handler returns an empty string.
                StringPromo &= " LEFT OUTER JOIN TB_LOTE ON " & _
                               " TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & _
                               " TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & _
                               " DTA_VENCIMENTO >= '" & Literal(oSel.sVencimento) & "01' AND " & _
                               " DTA_VENCIMENTO <= '" & Literal(oSel.sVencimento.Substring(0, 6)) & Fim & " 23:59:59' AND " & _
                               " TB_LOTE.NRO_LOTE = (SELECT TOP 1 NRO_LOTE FROM TB_LOTE " & _
                                                    " WHERE " & _
                                                    " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & _
                                                    " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & _
                                                    " STATUS_LOTE = 'A' AND " & _
                                                    " DTA_VENCIMENTO >= '" & Literal(oSel.sVencimento) & "01' AND " & _
                                                    " DTA_VENCIMENTO <= '" & Literal(oSel.sVencimento.Substring(0, 6)) & Fim & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) AND " & _
                               " TB_LOTE.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE " & _
                                                    " WHERE " & _
                                                    " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & _
                                                    " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & _
                                                    " STATUS_LOTE = 'A' AND " & _
                                                    " DTA_VENCIMENTO >= '" & Literal(oSel.sVencimento) & "01' AND " & _
                                                    " DTA_VENCIMENTO <= '" & Literal(oSel.sVencimento.Substring(0, 6)) & Fim & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) AND " & _
                               " TB_LOTE.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE " & _
                                                    " WHERE " & _
                                                    " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & _
                                                    " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & _
                                                    " STATUS_LOTE = 'A' AND " & _
                                                    " DTA_VENCIMENTO >= '" & Literal(oSel.sVencimento) & "01' AND " & _
                                                    " DTA_VENCIMENTO <= '" & Literal(oSel.sVencimento.Substring(0, 6)) & Fim & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) " & vbNewLine


            End If
            ' The movement-items join is added only when a sale-date bound is set. It can give one
            ' row per matching movement item.
            If oSel.sVendaate <> String.Empty OrElse oSel.sVendade <> String.Empty Then
                StringPromo &= " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON" & vbNewLine & _
                                   " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO" & vbNewLine & _
                                   " AND " & _
                                   " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbNewLine
            End If

            ' With a promotion code, every product row is paired with that one promotion and its
            ' store links and tier rows. The row is kept only if the promotion is shared with 'M'
            ' or linked to @CODLOJA, and if the stock row belongs to @CODLOJA.
            If oSel.sCodPromo <> String.Empty Then
                StringPromo &= " LEFT OUTER JOIN TB_PROMOCAO ON " & vbNewLine & _
                               " TB_PROMOCAO.COD_PROMOCAO = '" & Literal(oSel.sCodPromo) & "' " & vbNewLine & _
                               " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbNewLine & _
                               " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & _
                               " LEFT OUTER JOIN TB_PROMO_PRODUTO ON " & vbNewLine & _
                               " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbNewLine & _
                               " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbNewLine & _
                               " WHERE " & vbNewLine & _
                               " TB_PROMOCAO.COD_PROMOCAO = '" & Literal(oSel.sCodPromo) & "' AND " & vbNewLine & _
                               " (TB_PROMOCAO.FLAG_SHARE = 'M' OR TB_PROMO_LOJA.COD_LOJA = @CODLOJA ) AND " & vbNewLine & _
                               " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA  " & vbNewLine
            Else
                ' Without a promotion code, the only base condition is the stock row's store.
                StringPromo &= " WHERE  " & vbNewLine & _
                               " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA  " & vbNewLine

            End If
            ' The text and oSel are handed to StringConexao.RetornaSelecao here. At this point the
            ' WHERE clause already exists, and the days-without-sale filter and ORDER BY have not
            ' been added yet.
            Almevik.StringConexao.RetornaSelecao(StringPromo, oSel, False)

            ' iDiasNVda keeps only products whose last sale is at least that many days back: 90
            ' means DTA_ULTIMA_VENDA on or before today minus 90 days. Products with no recorded
            ' last sale fail the comparison and drop out.
            If oSel.iDiasNVda > 0 Then
                ' IndexOf finds the WHERE written above, so the condition is joined with AND. Text
                ' without one would start the clause instead.
                If StringPromo.IndexOf("WHERE") > 0 Then
                    StringPromo &= " AND TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA <= DATEADD(DAY,-" & oSel.iDiasNVda & ",GETDATE()) "
                Else
                    StringPromo &= " WHERE TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA <=DATEADD(DAY,-" & oSel.iDiasNVda & ",GETDATE()) "
                End If
            End If
            ' The ORDER BY goes last, after every condition.
            StringPromo &= " ORDER BY  DSC_PRODUTO  " & vbNewLine

        Catch ex As Exception
            ' Any exception, including a failed date conversion, yields an empty string.
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Makes text usable inside a quoted SQL literal by doubling each single quote, so D'AGUA
    ''' becomes D''AGUA. Nothing becomes an empty string, so a missing value is written as '' rather
    ''' than NULL.
    ''' </summary>
    Private Shared Function Literal(ByVal sValor As String) As String
        If sValor Is Nothing Then
            Return String.Empty
        End If
        Return sValor.Replace("'", "''")
    End Function

End Class
