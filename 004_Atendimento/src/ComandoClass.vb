' Builds SQL Server command text for a customer-service flow: address, delivery-person and
' reference lookups, stock shortfall updates, lot selection, order upserts, and the payment and
' installment records of a budget. Each public method only builds and returns text and never
' touches a database, so running it is the caller's job. UpdateEnderecoCliente,
' UpdateEnderecoDependente and UpdateEncomenda use @ placeholders that the caller must bind before
' executing. The other methods put values straight into the text: each text value goes through
' TextoSql so embedded single quotes are doubled, and each decimal's comma is replaced by a point.
' Several writers use an IF EXISTS or IF NOT EXISTS guard so that one batch either inserts or
' updates the row for a key.
Partial Public Class ComandoClass

    ''' <summary>
    ''' Returns the address rows of one customer from TB_ENDERECOS, optionally narrowed to one
    ''' address type. When bTodosEnd is True, the customer's main address from TB_CLIENTE is
    ''' appended as an extra row. The method is declared As Object, but its value is always the
    ''' built string or an empty string.
    ''' </summary>
    Public Shared Function SelectEndereco(ByVal scodCli As String, ByVal sEndereco As String, bTodosEnd As Boolean) As Object
        Try

            SelectEndereco = "   SELECT COD_CLIENTE, " & vbNewLine &
                            "      COD_LOJA," & vbNewLine &
                            "      COD_TIPO_ENDERECO," & vbNewLine &
                            "      NRO_CEP, " & vbNewLine &
                            "      NOME_LOGRADOURO," & vbNewLine &
                            "      NRO_IMOVEL," & vbNewLine &
                            "      COMPL_LOGR," & vbNewLine &
                            "      BAIRRO," & vbNewLine &
                            "      MUNICIPIO," & vbNewLine &
                            "      NRO_FONE " & vbNewLine &
                            "     FROM TB_ENDERECOS " & vbNewLine &
                            "   WHERE COD_CLIENTE='" & TextoSql(scodCli) & "'" & vbNewLine

            ' An empty sEndereco means no type filter, so every address type of the customer is
            ' returned. The filter is placed before the UNION, so it narrows only the TB_ENDERECOS
            ' branch and never the TB_CLIENTE one.
            If sEndereco <> String.Empty Then
                SelectEndereco &= "     AND COD_TIPO_ENDERECO='" & TextoSql(sEndereco) & "'"

            End If

            ' The second SELECT must match the first column for column. It fixes COD_TIPO_ENDERECO
            ' to '0' and renames COMPLEMENTO to COMPL_LOGR so both branches share names and order.
            ' Example: an empty sEndereco with bTodosEnd True, for a customer with two stored
            ' addresses and one TB_CLIENTE row, yields three rows; the third is tagged type '0'.
            If bTodosEnd Then
                'So retorna dados do cliente, se retornar todos os enderecos
                SelectEndereco &= "   UNION ALL " & vbNewLine &
                            "     SELECT COD_CLIENTE, " & vbNewLine &
                            "        COD_LOJA," & vbNewLine &
                            "        '0' AS COD_TIPO_ENDERECO," & vbNewLine &
                            "        NRO_CEP," & vbNewLine &
                            "        NOME_LOGRADOURO," & vbNewLine &
                            "        NRO_IMOVEL," & vbNewLine &
                            "        (COMPLEMENTO) AS COMPL_LOGR," & vbNewLine &
                            "        BAIRRO," & vbNewLine &
                            "        MUNICIPIO," & vbNewLine &
                            "        NRO_FONE" & vbNewLine &
                            "      FROM TB_CLIENTE" & vbNewLine &
                            "     WHERE COD_CLIENTE='" & TextoSql(scodCli) & "'" & vbNewLine

            End If

        Catch ex As Exception
            ' Any exception while building yields an empty string, which callers must treat as "no
            ' query".
            SelectEndereco = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists active delivery users, meaning FLG_ENTREGADOR must be 'S' and ST_REG must be 'A'. An
    ''' empty sEntregador returns all of them; otherwise the result is narrowed to that one user
    ''' code.
    ''' </summary>
    Public Shared Function SelectEntregador(ByVal sEntregador As String) As String
        Try
            SelectEntregador = " SELECT COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA " & vbNewLine &
                                "    FROM TB_USUARIO_SISTEMA" & vbNewLine &
                                "    WHERE FLG_ENTREGADOR ='S' AND ST_REG='A'"

            If sEntregador <> String.Empty Then

                SelectEntregador &= " AND COD_USUARIO_SISTEMA='" & TextoSql(sEntregador) & "'"
            End If

        Catch ex As Exception
            SelectEntregador = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Reads the observation rows of type '1' for a customer. UpdateReferencia writes that same
    ''' type, so the two methods read and write one reference text per customer.
    ''' </summary>
    Public Shared Function SelectReferencia(ByVal sCodCli As String) As String
        Try
            SelectReferencia = " SELECT COD_CLIENTE, COD_LOJA, COD_TIPO_OBS, TEXTO" & vbNewLine &
                               "  FROM TB_CLI_OBS WHERE COD_TIPO_OBS='1' AND COD_CLIENTE='" & TextoSql(sCodCli) & "'"
        Catch ex As Exception
            SelectReferencia = String.Empty
        End Try
    End Function
    Public Shared Function UpdateEnderecoCliente()
        Try

            UpdateEnderecoCliente = "  UPDATE TB_CLIENTE SET " & vbNewLine &
            "     NRO_DDD=@NRODDD, " & vbNewLine &
            "     NRO_FONE=@NROFONE, " & vbNewLine &
            "     NRO_IMOVEL=@NROIMOVEL, " & vbNewLine &
            "     NOME_LOGRADOURO=@NOMELOGRADOURO, " & vbNewLine &
            "     COMPLEMENTO=@COMPLEMENTO, " & vbNewLine &
            "     BAIRRO=@BAIRRO, " & vbNewLine &
            "     NRO_CEP=@NROCEP, " & vbNewLine &
            "     MUNICIPIO=@MUNICIPIO,   " & vbNewLine &
            "     DTA_ALTERACAO = GETDATE()" & vbNewLine &
            "   WHERE COD_CLIENTE = @CODCLIENTE"
        Catch ex As Exception
            UpdateEnderecoCliente = String.Empty
        End Try
    End Function
    Public Shared Function UpdateEnderecoDependente()
        Try
            UpdateEnderecoDependente = "  UPDATE TB_CONSUMIDOR_PRINC SET  " & vbNewLine &
            "     NRO_FONE=@NROFONE, " & vbNewLine &
            "     NRO_IMOVEL=@NROIMOVEL, " & vbNewLine &
            "     NOME_LOGRADOURO=@NOMELOGRADOURO, " & vbNewLine &
            "     COMPL_LOGR=@COMPLLOGR, " & vbNewLine &
            "     BAIRRO=@BAIRRO, " & vbNewLine &
            "     NRO_CEP=@NROCEP, " & vbNewLine &
            "     MUNICIPIO=@MUNICIPIO " & vbNewLine &
            "  WHERE COD_CLIENTE = @CODCLIENTE " & vbNewLine &
            "     AND COD_CONSUMIDOR=@CODCONSUMIDOR" & vbNewLine

            ' This is appended after a trailing vbNewLine so the two statements stay separate.
            ' @CODCLIENTE appears in both, so one bound value drives both.
            UpdateEnderecoDependente &= " UPDATE TB_CLIENTE SET " & vbNewLine &
            "     DTA_ALTERACAO = GETDATE() " & vbNewLine &
            "  WHERE COD_CLIENTE = @CODCLIENTE"


        Catch ex As Exception
            UpdateEnderecoDependente = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Adds dFalta to the stored shortfall of one product in one store instead of overwriting it,
    ''' so a negative dFalta lowers the shortfall. There is no Try here, so any exception reaches
    ''' the caller.
    ''' </summary>
    Public Shared Function UpdateFalta(ByVal sCodLoja As String, ByVal sCodProduto As String, ByVal dFalta As Decimal) As String

        ' Decimal.ToString follows the current culture. Under a comma culture, 1.5 prints as
        ' "1,5", and the Replace turns it into "1.5" so the SET clause reads one number rather
        ' than two comma-separated items.
        UpdateFalta = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
        " QTA_FALTA = QTA_FALTA + " & dFalta.ToString.Replace(",", ".") & ", " & vbNewLine &
        " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        " WHERE  " & vbNewLine &
        " COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & vbNewLine &
        " COD_PRODUTO = '" & TextoSql(sCodProduto) & "' " & vbNewLine
    End Function
    ''' <summary>
    ''' Upsert of the type '1' observation text for a customer: if a row exists, its TEXTO is
    ''' replaced; otherwise a new row is inserted with the same key. The pieces below must stay in
    ''' this order to keep BEGIN and END balanced around the IF/ELSE.
    ''' </summary>
    Public Shared Function UpdateReferencia(ByVal sCodCli As String, ByVal sReferencia As String) As String

        UpdateReferencia = " IF EXISTS (SELECT COD_CLIENTE FROM TB_CLI_OBS " & vbNewLine &
        " WHERE " & vbNewLine &
        " COD_TIPO_OBS='1' AND " & vbNewLine &
        " COD_CLIENTE='" & TextoSql(sCodCli) & "')" & vbNewLine &
        " BEGIN " & vbNewLine
        UpdateReferencia &= " UPDATE TB_CLI_OBS SET " & vbNewLine &
        " TEXTO = '" & TextoSql(sReferencia) & "'" & vbNewLine &
        " WHERE " & vbNewLine &
        " COD_TIPO_OBS='1' AND " & vbNewLine &
        " COD_CLIENTE='" & TextoSql(sCodCli) & "'"
        UpdateReferencia &= " END " & vbNewLine &
        " ELSE " & vbNewLine &
        " BEGIN " & vbNewLine

        ' The insert supplies only COD_CLIENTE, COD_TIPO_OBS and TEXTO; COD_LOJA, which
        ' SelectReferencia reads, is not given a value here.
        UpdateReferencia &= " INSERT INTO TB_CLI_OBS(COD_CLIENTE , COD_TIPO_OBS,TEXTO)VALUES('" & TextoSql(sCodCli) & "','1','" & TextoSql(sReferencia) & "')" & vbNewLine
        UpdateReferencia &= " END " & vbNewLine

    End Function
    ''' <summary>
    ''' Lists the lots of one product and store whose status is 'A' and whose quantity is still
    ''' positive. A NULL status becomes '' through ISNULL and so is left out. Each date is returned
    ''' twice: the raw column under the name with suffix 2, and a dd/mm/yyyy text (CONVERT style
    ''' 103) under the original name.
    ''' </summary>
    Public Shared Function Lote(ByVal sCodProd As String, ByVal sCodLOja As String) As String
        Try
            ' ORDER BY uses DTA_VENCIMENTO2, the raw date, because sorting the style-103 text
            ' would compare the day first. With text sorting, day 05 of a later month would come
            ' before day 20 of an earlier month.
            Lote = " SELECT " & vbNewLine &
                   " NRO_LOTE, " & vbNewLine &
                   " COD_PRODUTO, " & vbNewLine &
                   " STATUS_LOTE, " & vbNewLine &
                   " QTA_LOTE, " & vbNewLine &
                   " DTA_VENCIMENTO AS DTA_VENCIMENTO2, " & vbNewLine &
                   " CONVERT(VARCHAR,DTA_VENCIMENTO,103) AS DTA_VENCIMENTO, " & vbNewLine &
                   " DTA_FABRICACAO AS DTA_FABRICACAO2, " & vbNewLine &
                   " CONVERT(VARCHAR,DTA_FABRICACAO,103) AS DTA_FABRICACAO, " & vbNewLine &
                   " COD_LOJA, " & vbNewLine &
                   " NRO_MOVIMENTACAO, " & vbNewLine &
                   " DTA_MOVIMENTACAO, " & vbNewLine &
                   " QTA_ENTRADA " & vbNewLine &
                   " FROM TB_LOTE " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & TextoSql(sCodProd) & "' AND " & vbNewLine &
                   " COD_LOJA = '" & TextoSql(sCodLOja) & "' AND " & vbNewLine &
                   " ISNULL(STATUS_LOTE,'') = 'A' AND " & vbNewLine &
                   " QTA_LOTE > 0 " & vbNewLine &
                   " ORDER BY DTA_VENCIMENTO2 " & vbNewLine

        Catch ex As Exception
            Lote = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Looks up the lots with status 'A' for the store and product in strlote and adds one equality
    ''' filter for each other strlote field that is not empty. Results come back by expiry date,
    ''' earliest first. Unlike Lote, this query has no quantity filter.
    ''' </summary>
    Public Shared Function SelectLote(ByVal strlote As Almevik.ClassEstrutura.TB_LOTE, ByVal sDataFat As String) As String
        Try
            SelectLote = " SELECT " & vbNewLine &
                       "  COD_PRODUTO, " & vbNewLine &
                       "  NRO_MOVIMENTACAO, " & vbNewLine &
                       "  DTA_MOVIMENTACAO, " & vbNewLine &
                       "  COD_LOJA, " & vbNewLine &
                       "  NRO_LOTE, " & vbNewLine &
                       "  ISNULL(QTA_LOTE,0) AS QTA_LOTE, " & vbNewLine &
                       "  DTA_FABRICACAO," & vbNewLine &
                       "  STATUS_LOTE, " & vbNewLine &
                       "  DTA_VENCIMENTO FROM TB_LOTE " & vbNewLine &
                       "  WHERE  " & vbNewLine &
                       "     COD_LOJA='" & TextoSql(strlote.sCOD_LOJA) & "' AND " & vbNewLine &
                       "     COD_PRODUTO ='" & TextoSql(strlote.sCOD_PRODUTO) & "' AND" & vbNewLine &
                       "     STATUS_LOTE ='A'" & vbNewLine



            ' Under VB string comparison a Nothing field equals String.Empty, so unset fields are
            ' skipped. A strlote holding only store and product therefore returns every active lot
            ' for them.
            If strlote.sNRO_LOTE <> String.Empty Then
                SelectLote &= "   AND NRO_LOTE ='" & TextoSql(strlote.sNRO_LOTE) & "'" & vbNewLine
            End If
            ' The fabrication and expiry dates are compared as quoted text, so they must be in a
            ' format SQL Server can convert to the column's date type.
            If strlote.sDTA_FABRICACAO <> String.Empty Then
                SelectLote &= "   AND DTA_FABRICACAO ='" & TextoSql(strlote.sDTA_FABRICACAO) & "'" & vbNewLine
            End If
            ' An explicit expiry date takes precedence. Only when none is given does sDataFat act
            ' as a lower bound, and the >= keeps a lot that expires on the billing date itself.
            If strlote.sDTA_VENCIMENTO <> String.Empty Then
                SelectLote &= "   AND DTA_VENCIMENTO ='" & TextoSql(strlote.sDTA_VENCIMENTO) & "'" & vbNewLine
            Else
                If sDataFat <> String.Empty Then

                    'O lote precisa ser maior que a data do faturamento para ser valido
                    SelectLote &= "   AND DTA_VENCIMENTO >='" & TextoSql(sDataFat) & "'" & vbNewLine

                End If

            End If
            If strlote.sNRO_MOVIMENTACAO <> String.Empty Then
                SelectLote &= "   AND NRO_MOVIMENTACAO ='" & TextoSql(strlote.sNRO_MOVIMENTACAO) & "'" & vbNewLine
            End If
            ' The movement date is matched on its first eight characters against CONVERT style
            ' 112, which renders yyyymmdd, so sDTA_MOVIMENTACAO must start that way and anything
            ' after is ignored. A value shorter than eight characters makes Substring throw, and
            ' the Catch turns that into an empty string.
            If strlote.sDTA_MOVIMENTACAO <> String.Empty Then
                SelectLote &= "   AND CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) ='" & TextoSql(strlote.sDTA_MOVIMENTACAO.Substring(0, 8)) & "'" & vbNewLine
            End If

            ' This is appended last because ORDER BY must follow every WHERE condition added
            ' above.
            SelectLote &= "   ORDER BY DTA_VENCIMENTO ASC"

        Catch ex As Exception
            SelectLote = String.Empty
        End Try
    End Function

    Public Shared Function UpdateEncomenda() As String

        Try
            ' In the ELSE branch, @QTDENCOMENDAATU holds the stored QTD_ENCOMENDA plus the
            ' incoming @QTDENCOMENDA; for example, stored 2 and incoming 3 leaves 5. Under SQL
            ' arithmetic, a NULL stored quantity makes the sum NULL. The four key columns are left
            ' out of the SET list because they form the match.
            UpdateEncomenda = "IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ENCOMENDAS WHERE COD_PRODUTO=@CODPRODUTO " & vbNewLine &
                        "  AND COD_CLIENTE=@CODCLIENTE AND COD_LOJA=@CODLOJA " & vbNewLine &
                        "  AND DTA_ENCOMENDA=@DTAENCOMENDA) " & vbNewLine &
                        "  BEGIN " & vbNewLine &
                        "     INSERT INTO TB_ENCOMENDAS  " & vbNewLine &
                        "     (COD_CLIENTE, " & vbNewLine &
                        "      COD_DEPENDENTE, COD_LOJA, " & vbNewLine &
                        "      COD_PRODUTO, COD_USUARIO, " & vbNewLine &
                        "      DSC_OBSERVACAO, DTA_EMISSAO, " & vbNewLine &
                        "      DTA_ENCOMENDA, DTA_ENTREGA, " & vbNewLine &
                        "      DTA_PREVISTO, DTA_ULT_ALTERACAO, " & vbNewLine &
                        "      NRO_PEDIDO, NRO_VENDA, " & vbNewLine &
                        "      QTD_ATENDIDO, QTD_ENCOMENDA, " & vbNewLine &
                        "      QTD_ENTREGA, STS_ENCOMENDA, " & vbNewLine &
                        "      VLR_VENDA) " & vbNewLine &
                        "     VALUES " & vbNewLine &
                        "     (@CODCLIENTE, " & vbNewLine &
                        "      @CODDEPENDENTE, @CODLOJA, " & vbNewLine &
                        "      @CODPRODUTO, @CODUSUARIO, " & vbNewLine &
                        "      @DSCOBSERVACAO, @DTAEMISSAO, " & vbNewLine &
                        "      @DTAENCOMENDA, @DTAENTREGA, " & vbNewLine &
                        "      @DTAPREVISTO, GETDATE(), " & vbNewLine &
                        "      @NROPEDIDO, @NROVENDA, " & vbNewLine &
                        "      @QTDATENDIDO, @QTDENCOMENDA, " & vbNewLine &
                        "      @QTDENTREGA, @STSENCOMENDA, " & vbNewLine &
                        "      @VLRVENDA) " & vbNewLine &
                        "  END " & vbNewLine &
                        "  ELSE " & vbNewLine &
                        "  BEGIN " & vbNewLine &
                        "  DECLARE @QTDENCOMENDAATU DECIMAL(12,4) " & vbNewLine &
                        " SELECT @QTDENCOMENDAATU= (SELECT QTD_ENCOMENDA + @QTDENCOMENDA FROM TB_ENCOMENDAS " & vbNewLine &
                        "     WHERE COD_PRODUTO=@CODPRODUTO AND COD_CLIENTE=@CODCLIENTE " & vbNewLine &
                        "        AND COD_LOJA=@CODLOJA AND DTA_ENCOMENDA=@DTAENCOMENDA) " & vbNewLine &
                        "     UPDATE TB_ENCOMENDAS SET " & vbNewLine &
                        "        COD_DEPENDENTE =@CODDEPENDENTE, " & vbNewLine &
                        "        COD_USUARIO =@CODUSUARIO," & vbNewLine &
                        "        DSC_OBSERVACAO = @DSCOBSERVACAO," & vbNewLine &
                        "        DTA_EMISSAO = @DTAEMISSAO," & vbNewLine &
                        "        DTA_ENTREGA = @DTAENTREGA," & vbNewLine &
                        "        DTA_PREVISTO = @DTAPREVISTO," & vbNewLine &
                        "        DTA_ULT_ALTERACAO=GETDATE()," & vbNewLine &
                        "        NRO_PEDIDO = @NROPEDIDO," & vbNewLine &
                        "        NRO_VENDA = @NROVENDA," & vbNewLine &
                        "        QTD_ATENDIDO = @QTDATENDIDO," & vbNewLine &
                        "        QTD_ENCOMENDA = @QTDENCOMENDAATU," & vbNewLine &
                        "		   STS_ENCOMENDA  = @STSENCOMENDA," & vbNewLine &
                        "        VLR_VENDA = @VLRVENDA" & vbNewLine &
                        "     FROM TB_ENCOMENDAS " & vbNewLine &
                        "  WHERE COD_PRODUTO=@CODPRODUTO " & vbNewLine &
                        "     AND COD_CLIENTE=@CODCLIENTE " & vbNewLine &
                        "     AND COD_LOJA=@CODLOJA " & vbNewLine &
                        "     AND DTA_ENCOMENDA=@DTAENCOMENDA" & vbNewLine &
                        "  END"

        Catch ex As Exception
            UpdateEncomenda = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes the installment plan rows of one budget, identified by number, store and date. The
    ''' IF EXISTS guard makes the batch do nothing when no row matches. The multi-line literal
    ''' carries its line breaks and tabs into the SQL as written.
    ''' </summary>
    Public Shared Function DeletaCrediario(ByVal sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, ByVal sDTA_ORCAMENTO As String) As String

        DeletaCrediario = " IF EXISTS(SELECT TOP 1 NRO_ORCAMENTO FROM TB_CREDIARIO_ORCAMENTO
								   WHERE
									NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
									COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
									DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "')
 BEGIN
	DELETE TB_CREDIARIO_ORCAMENTO
			WHERE
			NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
			COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
			DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "'
 END
"
    End Function


    ''' <summary>
    ''' Clears a budget's payment rows and then its installment plan in one batch, each under its
    ''' own IF EXISTS guard with the same three-part key. The second block is the same text that
    ''' DeletaCrediario builds.
    ''' </summary>
    Public Shared Function DeletaPagto(ByVal sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, ByVal sDTA_ORCAMENTO As String) As String

        DeletaPagto = " IF EXISTS(SELECT TOP 1 NRO_ORCAMENTO FROM TB_PAGTO_ORCAMENTO
								   WHERE
									NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
									COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
									DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "')
 BEGIN
	DELETE TB_PAGTO_ORCAMENTO
			WHERE
			NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
			COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
			DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "'
 END
"
        ' Each IF stands alone, so this block runs whether or not any payment row existed.
        DeletaPagto &= " IF EXISTS(SELECT TOP 1 NRO_ORCAMENTO FROM TB_CREDIARIO_ORCAMENTO
								   WHERE
									NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
									COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
									DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "')
 BEGIN
	DELETE TB_CREDIARIO_ORCAMENTO
			WHERE
			NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
			COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
			DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "'
 END
"

    End Function

    ''' <summary>
    ''' Upsert of the installment plan row for a budget keyed by number, date and store. It inserts
    ''' when no row exists; otherwise it overwrites the count, values, text, start number and
    ''' period. No return type is declared, so the string comes back as Object.
    ''' </summary>
    Public Shared Function InserirCrediario(ByVal sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, ByVal sDTA_ORCAMENTO As String, ByVal iNRO_PARCELA As Integer, ByVal dVLR_FINAL As Decimal, ByVal dVlr_PARCELA As Decimal, ByVal sDSC_TEXTO As String, ByVal iNRO_INICIAL As Integer, ByVal iQTD_PERIODO As Integer)

        InserirCrediario = " IF NOT EXISTS (SELECT TOP 1 NRO_ORCAMENTO FROM TB_CREDIARIO_ORCAMENTO " &
                            " WHERE" & vbNewLine &
                            " NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND" & vbNewLine &
                            " DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "' AND" & vbNewLine &
                            " COD_LOJA = '" & TextoSql(sCOD_LOJA) & "') " & vbNewLine &
                            " BEGIN " & vbNewLine
        ' NRO_PARCELA and the two decimals are written as quoted text and left for the server to
        ' convert, while NRO_INICIAL and QTD_PERIODO go in unquoted. The multi-line literal before
        ' iQTD_PERIODO puts a line break into the SQL.
        InserirCrediario &= "INSERT INTO TB_CREDIARIO_ORCAMENTO(" & vbNewLine &
                        " NRO_ORCAMENTO," & vbNewLine &
                        " DTA_ORCAMENTO," & vbNewLine &
                        " COD_LOJA," & vbNewLine &
                        " NRO_PARCELA," & vbNewLine &
                        " VLR_FINAL," & vbNewLine &
                        " VLR_PARCELA," & vbNewLine &
                        " DSC_TEXTO, " & vbNewLine &
                        " NRO_INICIAL, " & vbNewLine &
                        " QTD_PERIODO)" & vbNewLine &
                        " VALUES(" & vbNewLine &
                        "'" & TextoSql(sNRO_ORCAMENTO) & "'," & vbNewLine &
                        "'" & TextoSql(sDTA_ORCAMENTO) & "'," & vbNewLine &
                        "'" & TextoSql(sCOD_LOJA) & "'," & vbNewLine &
                        "'" & iNRO_PARCELA & "'," & vbNewLine &
                        "'" & dVLR_FINAL.ToString.Replace(",", ".") & "'," & vbNewLine &
                        "'" & dVlr_PARCELA.ToString.Replace(",", ".") & "'," & vbNewLine &
                        "'" & TextoSql(sDSC_TEXTO) & "', " & vbNewLine &
                        "" & iNRO_INICIAL & ",
" & iQTD_PERIODO & ")" & vbNewLine

        ' END, ELSE and BEGIN sit between the insert and the update, so only one of them runs per
        ' execution.
        InserirCrediario &= " END " & vbNewLine &
        " ELSE " & vbNewLine &
        " BEGIN " & vbNewLine

        InserirCrediario &= "UPDATE TB_CREDIARIO_ORCAMENTO SET" & vbNewLine &
                            " NRO_PARCELA = '" & iNRO_PARCELA & "'," & vbNewLine &
                            " VLR_FINAL = '" & dVLR_FINAL.ToString.Replace(",", ".") & "'," & vbNewLine &
                            " VLR_PARCELA = '" & dVlr_PARCELA.ToString.Replace(",", ".") & "'," & vbNewLine &
                            " DSC_TEXTO = '" & TextoSql(sDSC_TEXTO) & "'," & vbNewLine &
                            " NRO_INICIAL = " & iNRO_INICIAL & ", " & vbNewLine &
                            " QTD_PERIODO = " & iQTD_PERIODO & vbNewLine &
                            " WHERE" & vbNewLine &
                            " NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND" & vbNewLine &
                            " DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "' AND" & vbNewLine &
                            " COD_LOJA = '" & TextoSql(sCOD_LOJA) & "'" & vbNewLine

        InserirCrediario &= " END " & vbNewLine
    End Function
    ''' <summary>
    ''' Upsert of one payment row of a budget. The key adds IDE_SEQFIS and COD_MEIO_PAGAMENTO to the
    ''' budget number, store and date, so one budget can hold one row per sequence and payment
    ''' method. The dVLR_TROCA argument fills the VLR_TROCO column. Decimals are written unquoted
    ''' after the comma-to-point swap, while IDE_SEQFIS is quoted.
    ''' </summary>
    Public Shared Function InserirPagto(ByVal sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, ByVal sDTA_ORCAMENTO As String, ByVal iIDE_SEQFIS As Integer, ByVal sCOD_MEIO_PAGAMENTO As String, ByVal dVLR_PAGAMENTO As Decimal, ByVal sSTS_PAGAMENTO As String, ByVal sCOD_RELACIONADO As String, ByVal sFLG_RELACIONADO As String, ByVal dVLR_DESCONTO As Decimal, ByVal sDSC_RELACIONADO As String, ByVal sNRO_RELACIONADO As String, ByVal sNRO_AUTORIZACAO As String, ByVal sDTA_RELACIONADO As String, ByVal iQTD_PARCELA As Integer, ByVal iNRO_DIAPARC As Integer, ByVal sNRO_CPFCNPJ As String, ByVal sCOD_CLIENTE As String, ByVal dVLR_TROCA As Decimal) As String

        ' The UPDATE branch rewrites every non-key column with the same values the INSERT would
        ' use. Repeating a call with the same arguments therefore leaves one row in the same
        ' state.
        InserirPagto = "IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_PAGTO_ORCAMENTO
								   WHERE
									NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
									COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
									DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "' AND
									IDE_SEQFIS = '" & iIDE_SEQFIS & "' AND
									COD_MEIO_PAGAMENTO = '" & TextoSql(sCOD_MEIO_PAGAMENTO) & "')
BEGIN
	INSERT INTO TB_PAGTO_ORCAMENTO(
	NRO_ORCAMENTO,
	COD_LOJA,
	DTA_ORCAMENTO,
	IDE_SEQFIS,
	COD_MEIO_PAGAMENTO,
	VLR_PAGAMENTO,
	STS_PAGAMENTO,
	COD_RELACIONADO,
	FLG_RELACIONADO, 
  VLR_DESCONTO, 
  DSC_RELACIONADO, 
  NRO_RELACIONADO, 
  NRO_AUTORIZACAO, 
  DTA_RELACIONADO, 
  QTD_PARCELA, 
  NRO_DIAPARC, 
  NRO_CPFCNPJ, 
  COD_CLIENTE, 
  VLR_TROCO)
	VALUES(
	'" & TextoSql(sNRO_ORCAMENTO) & "',
	'" & TextoSql(sCOD_LOJA) & "',
	'" & TextoSql(sDTA_ORCAMENTO) & "',
	'" & iIDE_SEQFIS & "',
	'" & TextoSql(sCOD_MEIO_PAGAMENTO) & "',
" & dVLR_PAGAMENTO.ToString.Replace(",", ".") & ",
	'" & TextoSql(sSTS_PAGAMENTO) & "',
	'" & TextoSql(sCOD_RELACIONADO) & "',
	'" & TextoSql(sFLG_RELACIONADO) & "', 
" & dVLR_DESCONTO.ToString.Replace(",", ".") & ", 
'" & TextoSql(sDSC_RELACIONADO) & "', 
'" & TextoSql(sNRO_RELACIONADO) & "', 
'" & TextoSql(sNRO_AUTORIZACAO) & "', 
'" & TextoSql(sDTA_RELACIONADO) & "', 
" & iQTD_PARCELA & ", 
" & iNRO_DIAPARC & ", 
'" & TextoSql(sNRO_CPFCNPJ) & "',
'" & TextoSql(sCOD_CLIENTE) & "', 
" & dVLR_TROCA.ToString.Replace(",", ".") & ")
End
Else
BEGIN
	UPDATE TB_PAGTO_ORCAMENTO Set 
			VLR_PAGAMENTO = " & dVLR_PAGAMENTO.ToString.Replace(",", ".") & ",
			STS_PAGAMENTO = '" & TextoSql(sSTS_PAGAMENTO) & "',
			COD_RELACIONADO = '" & TextoSql(sCOD_RELACIONADO) & "',
			FLG_RELACIONADO = '" & TextoSql(sFLG_RELACIONADO) & "',
        VLR_DESCONTO = " & dVLR_DESCONTO.ToString.Replace(",", ".") & ", 
        DSC_RELACIONADO = '" & TextoSql(sDSC_RELACIONADO) & "', 
        NRO_RELACIONADO = '" & TextoSql(sNRO_RELACIONADO) & "', 
        NRO_AUTORIZACAO = '" & TextoSql(sNRO_AUTORIZACAO) & "', 
        DTA_RELACIONADO = '" & TextoSql(sDTA_RELACIONADO) & "', 
        QTD_PARCELA = " & iQTD_PARCELA & ", 
        NRO_DIAPARC = " & iNRO_DIAPARC & ",
        NRO_CPFCNPJ = '" & TextoSql(sNRO_CPFCNPJ) & "', 
        COD_CLIENTE = '" & TextoSql(sCOD_CLIENTE) & "', 
        VLR_TROCO = " & dVLR_TROCA.ToString.Replace(",", ".") & "
			WHERE
			NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND
			COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND
			DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "' AND
			IDE_SEQFIS = '" & iIDE_SEQFIS & "' AND
			COD_MEIO_PAGAMENTO = '" & TextoSql(sCOD_MEIO_PAGAMENTO) & "'
" & vbNewLine & "END
"
    End Function
    ''' <summary>
    ''' Reads all payment rows of a budget. Nullable columns are wrapped in ISNULL so numbers come
    ''' back as 0, text as '' and DTA_RELACIONADO as a fixed default date, letting readers skip
    ''' DBNull checks. The column list mirrors what InserirPagto writes.
    ''' </summary>
    Public Shared Function SelectPagto(ByVal sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, ByVal sDTA_ORCAMENTO As String) As String
        SelectPagto = " SELECT " & vbNewLine &
        " NRO_ORCAMENTO, " & vbNewLine &
        " COD_LOJA, " & vbNewLine &
        " DTA_ORCAMENTO, " & vbNewLine &
        " IDE_SEQFIS, " & vbNewLine &
        " COD_MEIO_PAGAMENTO, " & vbNewLine &
        " ISNULL(VLR_PAGAMENTO,0) AS VLR_PAGAMENTO, " & vbNewLine &
        " ISNULL(STS_PAGAMENTO,'') AS STS_PAGAMENTO, " & vbNewLine &
        " ISNULL(COD_RELACIONADO,'') AS COD_RELACIONADO, " & vbNewLine &
        " ISNULL(FLG_RELACIONADO,'') AS FLG_RELACIONADO, " & vbNewLine &
        " ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO, " & vbNewLine &
        " ISNULL(DSC_RELACIONADO,'') AS DSC_RELACIONADO, " & vbNewLine &
        " ISNULL(NRO_RELACIONADO,'') AS NRO_RELACIONADO, " & vbNewLine &
        " ISNULL(NRO_AUTORIZACAO,'') AS NRO_AUTORIZACAO, " & vbNewLine &
        " ISNULL(DTA_RELACIONADO,'19000101') AS DTA_RELACIONADO, " & vbNewLine &
        " ISNULL(QTD_PARCELA,0) AS QTD_PARCELA, " & vbNewLine &
        " ISNULL(NRO_DIAPARC,0) AS NRO_DIAPARC, " & vbNewLine &
        " ISNULL(NRO_CPFCNPJ,'') AS NRO_CPFCNPJ," & vbNewLine &
        " ISNULL(COD_CLIENTE,'') AS COD_CLIENTE, " & vbNewLine &
        " ISNULL(VLR_TROCO,0) AS VLR_TROCO " & vbNewLine &
        " FROM TB_PAGTO_ORCAMENTO" & vbNewLine &
        " WHERE" & vbNewLine &
        " NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND" & vbNewLine &
        " COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND" & vbNewLine &
        " DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "'" & vbNewLine

    End Function


    ''' <summary>
    ''' Reads the installment plan of a budget with SELECT *, so the returned columns follow the
    ''' TB_CREDIARIO_ORCAMENTO definition rather than a fixed list. InserirCrediario writes one row
    ''' per number, store and date.
    ''' </summary>
    Public Shared Function SelectPagtoCRed(ByVal sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, ByVal sDTA_ORCAMENTO As String) As String
        SelectPagtoCRed = " SELECT * " & vbNewLine &
        " FROM TB_CREDIARIO_ORCAMENTO " & vbNewLine &
        " WHERE " & vbNewLine &
        " NRO_ORCAMENTO = '" & TextoSql(sNRO_ORCAMENTO) & "' AND" & vbNewLine &
        " COD_LOJA = '" & TextoSql(sCOD_LOJA) & "' AND" & vbNewLine &
        " DTA_ORCAMENTO = '" & TextoSql(sDTA_ORCAMENTO) & "'" & vbNewLine
    End Function

    ''' <summary>
    ''' Prepares a value for placement between single quotes in the SQL text by doubling each quote:
    ''' d'agua becomes d''agua and reads back with one quote. Nothing becomes an empty string, which
    ''' gives the empty literal '' instead of an exception.
    ''' </summary>
    Private Shared Function TextoSql(ByVal sValor As String) As String
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function

End Class
