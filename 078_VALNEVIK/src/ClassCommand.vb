' Builds T-SQL command text for store sales data: each Shared function takes key values such as
' store, sale or movement number and date, and splices them into a SELECT or, for Brinde, a
' conditional INSERT/UPDATE batch. Every text argument goes through EscapaTexto first and is then
' placed inside single-quoted literals. The functions keep no state and can be called in any
' order; they only return text, and running it is the caller's job. Brinde, BuscaEcf and
' BuscaEcfDados catch any exception and return an empty string, so callers should check for that
' before executing. Every query except BuscaEntrega reads with NOLOCK, and many wrap nullable
' numeric columns in ISNULL(...,0), so readers get 0 instead of DBNull for those columns.
Imports Auxiliares

Partial Public Class ClassCommand

    Private Shared oData As New Auxiliares.Data

    ''' <summary>
    ''' Prepares a value to sit between single quotes in the generated SQL by doubling each
    ''' apostrophe, so AB'C becomes AB''C and SQL Server reads it back as one quote. Nothing becomes
    ''' an empty string, so a missing argument produces '' in the query instead of a
    ''' NullReferenceException. BuscaItem relies on this to treat a missing final date as empty.
    ''' </summary>
    Private Shared Function EscapaTexto(ByVal sValor As String) As String
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function

#Region " Comandos de select para envio "

    ''' <summary>
    ''' Returns one T-SQL batch that credits or debits loyalty points in TB_BRINDE for a
    ''' client/consumer pair, depending on whether the sale already exists in TB_VENDAS and on
    ''' sStatus. A new sale with any status other than C or D adds dQtd_Ponto. Status C or D
    ''' subtracts dQtd_Ponto, or zeroes the balance if it is too small, but only if TB_VENDAS does
    ''' not already hold that sale with that status. All branching happens in SQL at execution time;
    ''' this method only decides the literal text.
    ''' </summary>
    Public Shared Function Brinde(ByVal strBrinde As ClassEstrutura.TB_BRINDE, ByVal sNroVenda As String, ByVal sDtaVenda As String, ByVal sCodLoja As String, ByVal sStatus As String) As String
        Try
            ' All four key strings and the client code are escaped before any concatenation. The
            ' client code is overwritten inside strBrinde, and every later use reads that escaped
            ' field.
            sNroVenda = EscapaTexto(sNroVenda)
            sDtaVenda = EscapaTexto(sDtaVenda)
            sCodLoja = EscapaTexto(sCodLoja)
            sStatus = EscapaTexto(sStatus)
            strBrinde.sCod_Cliente = EscapaTexto(strBrinde.sCod_Cliente)

            ' sCod_Consumidor is turned into a complete SQL literal, quotes included, so later
            ' fragments splice it in without adding quotes. A null or blank consumer becomes ''
            ' and matches rows where ISNULL(COD_CONSUMIDOR,'') = ''. That makes a missing consumer
            ' and an empty one the same key, and an INSERT for such a client stores an empty
            ' string rather than NULL.
            If strBrinde.sCod_Consumidor Is Nothing OrElse strBrinde.sCod_Consumidor.Trim() = String.Empty Then
                strBrinde.sCod_Consumidor = "''"
            Else
                strBrinde.sCod_Consumidor = "'" & EscapaTexto(strBrinde.sCod_Consumidor) & "'"
            End If

            ' Credit branch. It runs only when no TB_VENDAS row has this sale number, date and
            ' store, and the status is neither C nor D. The status test is done in SQL by
            ' comparing two literals. For example, sStatus V yields 'V' <> 'C' AND 'V' <> 'D',
            ' which is true. Once the sale has been recorded, sending the same batch again does
            ' not credit the points a second time.
            Dim strComando As String = " IF NOT EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & vbCrLf & _
                                            "							   WHERE  " & vbCrLf & _
                                            "							   NRO_VENDA = '" & sNroVenda & "' AND " & vbCrLf & _
                                            "							   DTA_HRA_VENDA = '" & sDtaVenda & "' AND " & vbCrLf & _
                                            "							   COD_LOJA = '" & sCodLoja & "') AND '" & sStatus & "' <> 'C' AND '" & sStatus & "' <> 'D' " & vbCrLf & _
                                    " BEGIN " & vbCrLf

            ' Inserts a new balance row when the client/consumer pair has none; otherwise it adds
            ' to the existing QTD_PONTO, treating NULL as 0. The point value is written with the
            ' current culture's ToString, and a comma is swapped for a dot so SQL reads it as a
            ' decimal. For example, 2,5 under a comma-decimal culture becomes 2.5. The same
            ' conversion is repeated in every later use of dQtd_Ponto.
            strComando &= "IF NOT EXISTS(SELECT COD_CLIENTE FROM TB_BRINDE (NOLOCK) WHERE COD_CLIENTE = '" & strBrinde.sCod_Cliente & "' AND ISNULL(COD_CONSUMIDOR,'') = " & strBrinde.sCod_Consumidor & ") " & vbCrLf & _
                            " BEGIN " & vbCrLf & _
                            "		INSERT INTO TB_BRINDE ( " & vbCrLf & _
                            "			COD_CLIENTE , " & vbCrLf & _
                            "			COD_CONSUMIDOR, " & vbCrLf & _
                            "			QTD_PONTO) " & vbCrLf & _
                            "		VALUES( " & vbCrLf & _
                            "			'" & strBrinde.sCod_Cliente & "', " & vbCrLf & _
                            "			" & strBrinde.sCod_Consumidor & ", " & vbCrLf & _
                                            strBrinde.dQtd_Ponto.ToString().Replace(",", ".") & ") " & vbCrLf & _
                            " END " & vbCrLf & _
                            " ELSE " & vbCrLf & _
                            " BEGIN " & vbCrLf & _
                            "		UPDATE TB_BRINDE SET " & vbCrLf & _
                            "        QTD_PONTO = ISNULL(QTD_PONTO,0) + " & strBrinde.dQtd_Ponto.ToString().Replace(",", ".") + vbCrLf & _
                            "		WHERE " & vbCrLf & _
                            "			COD_CLIENTE = '" & strBrinde.sCod_Cliente & "' AND " & vbCrLf & _
                            "			ISNULL(COD_CONSUMIDOR,'')= " & strBrinde.sCod_Consumidor & "  " & vbCrLf & _
                            "END " & vbCrLf

            ' Closes the BEGIN opened after the sale-existence test, so the following ELSE IF
            ' belongs to that outer IF.
            strComando &= " END " & vbCrLf

            ' Debit branch, reached when the sale already exists or the status is C or D. It fires
            ' for status D only if no TB_VENDAS row for the sale has STS_VENDA D, and for status C
            ' only if none has STS_VENDA C. The two alternatives are joined by OR inside separate
            ' parentheses. This makes a return or cancellation debit at most once per status. An
            ' existing sale with any other status matches neither branch, and the batch does
            ' nothing.
            strComando &= " ELSE IF ('" & sStatus & "' = 'D' AND " & vbCrLf & _
                            "  NOT EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & vbCrLf & _
            "							   WHERE  " & vbCrLf & _
            "							   NRO_VENDA = '" & sNroVenda & "' AND " & vbCrLf & _
            "							   DTA_HRA_VENDA = '" & sDtaVenda & "' AND " & vbCrLf & _
            "							   COD_LOJA= '" & sCodLoja & "' AND                        STS_VENDA = 'D'))  OR ( '" & sStatus & "' = 'C' AND " & vbCrLf & _
                           "  NOT EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK)" & vbCrLf & _
                           "							   WHERE  " & vbCrLf & _
                           "							   NRO_VENDA = '" & sNroVenda & "' AND " & vbCrLf & _
                           "							   DTA_HRA_VENDA = '" & sDtaVenda & "' AND " & vbCrLf & _
                           "							   COD_LOJA = '" & sCodLoja & "' AND                        STS_VENDA = 'C')) " & vbCrLf & _
                                    " BEGIN " & vbCrLf

            ' Compares the current balance with the points to remove. If the pair has no row, the
            ' subquery returns NULL, the comparison is unknown, and control falls to the ELSE IF
            ' below.
            strComando &= " IF (SELECT TOP 1 ISNULL(QTD_PONTO,0) FROM TB_BRINDE (NOLOCK) " & _
                          " WHERE " & vbCrLf & _
                          " COD_CLIENTE = '" & strBrinde.sCod_Cliente & "' AND " & vbCrLf & _
                          " ISNULL(COD_CONSUMIDOR,'')= " & strBrinde.sCod_Consumidor & ") >= " & strBrinde.dQtd_Ponto.ToString().Replace(",", ".") + vbCrLf & " BEGIN " & vbCrLf

            ' Normal debit. For example, a balance of 20 with dQtd_Ponto 15 leaves 5.
            strComando &= "		UPDATE TB_BRINDE SET " & vbCrLf & _
            "       QTD_PONTO = ISNULL(QTD_PONTO,0) - " & strBrinde.dQtd_Ponto.ToString().Replace(",", ".") + vbCrLf & _
            "		WHERE " & vbCrLf & _
            "			COD_CLIENTE = '" & strBrinde.sCod_Cliente & "' AND " & vbCrLf & _
            "			ISNULL(COD_CONSUMIDOR,'')= " & strBrinde.sCod_Consumidor & "  " & vbCrLf

            ' Closes the sufficient-balance block so the zeroing branch can attach as its ELSE IF.
            strComando &= " END " & vbCrLf

            ' Insufficient balance: if the pair's row exists, QTD_PONTO is set to 0 rather than
            ' going negative. For example, a balance of 10 with 15 points to remove ends at 0. If
            ' the row does not exist, nothing is written.
            strComando &= " ELSE IF EXISTS(SELECT COD_CLIENTE FROM TB_BRINDE (NOLOCK) WHERE COD_CLIENTE = '" & strBrinde.sCod_Cliente & "' AND isnull(COD_CONSUMIDOR,'') = " & strBrinde.sCod_Consumidor & ") " & vbCrLf & _
                            " BEGIN " & vbCrLf & _
                            "		UPDATE TB_BRINDE SET " & vbCrLf & _
                            "       QTD_PONTO = 0 " & vbCrLf & _
                            "		WHERE " & vbCrLf & _
                            "			COD_CLIENTE = '" & strBrinde.sCod_Cliente & "' AND " & vbCrLf & _
                            "			ISNULL(COD_CONSUMIDOR,'')= " & strBrinde.sCod_Consumidor & "  " & vbCrLf

            ' Closes the zeroing block.
            strComando &= " END " & vbCrLf

            ' Closes the outer debit BEGIN. Every BEGIN in the batch now has its END, which the
            ' batch needs to parse.
            strComando &= " END " & vbCrLf

            ' The returned text has not been executed; an empty string from the Catch below
            ' signals that building failed.
            Return strComando
        Catch ex As Exception
            ' Any exception while building yields String.Empty instead of propagating, so the
            ' caller must not send an empty command.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Selects the sale header rows from TB_DADOS_VENDAS for one store, sale number, sale date-time
    ''' and status. The header carries the client, consumer and CPF/CNPJ number, plus the mileage
    ''' flag of the client (MILHA_PRINC) and of the linked secondary consumer.
    ''' </summary>
    Public Shared Function BuscaDados(ByVal sNroVda As String, ByVal sDtVda As String, ByVal sCodLoja As String, ByVal sStatus As String) As String

        Dim strComando As String = ""

        ' All four filters are escaped, then compared by exact equality, so the date-time must
        ' match the stored value exactly.
        sNroVda = EscapaTexto(sNroVda)
        sDtVda = EscapaTexto(sDtVda)
        sCodLoja = EscapaTexto(sCodLoja)
        sStatus = EscapaTexto(sStatus)

        ' Both joins are LEFT OUTER, so a sale with no client or secondary-consumer match still
        ' returns its row with NULL in FLAG_MILHAGEM, MILHA_PRINC and COD_CONSUMIDOR_RELAC. The
        ' secondary consumer is matched on both the client code and DV.COD_CONSUMIDOR =
        ' CS.COD_CONSUMIDOR_RELAC.
        strComando = " SELECT " & vbCrLf & _
                     " DV.NRO_VENDA, " & vbCrLf & _
                     " DV.DTA_HRA_VENDA, " & vbCrLf & _
                     " DV.COD_LOJA, " & vbCrLf & _
                     " DV.STS_VENDA, " & vbCrLf & _
                     " DV.FLG_DADOS_VENDAS, " & vbCrLf & _
                     " DV.COD_CLIENTE, " & vbCrLf & _
                     " DV.COD_CONSUMIDOR, " & vbCrLf & _
                     " DV.NRO_CGCPF, " & vbCrLf & _
                     " CS.FLAG_MILHAGEM, " & vbCrLf & _
                     " C.FLAG_MILHAGEM AS MILHA_PRINC, " & vbCrLf & _
                     " CS.COD_CONSUMIDOR_RELAC " & vbCrLf & _
                     " FROM TB_DADOS_VENDAS DV (NOLOCK) " & vbCrLf & _
                     " LEFT OUTER JOIN TB_CLIENTE C (NOLOCK) ON" & vbCrLf & _
                     "    C.COD_CLIENTE = DV.COD_CLIENTE" & vbCrLf & _
                     " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS (NOLOCK) ON " & vbCrLf & _
                     "    CS.COD_CLIENTE = DV.COD_CLIENTE AND " & vbCrLf & _
                     "    DV.COD_CONSUMIDOR = CS.COD_CONSUMIDOR_RELAC  " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     "    DV.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                     "    DV.NRO_VENDA = '" & sNroVda & "' AND  " & vbCrLf & _
                     "    DV.DTA_HRA_VENDA = '" & sDtVda & "' AND " & vbCrLf & _
                     "    DV.STS_VENDA = '" & sStatus & "' " & vbCrLf

        Return strComando

    End Function

    ''' <summary>
    ''' Returns the calculated and informed demand for every product row of one store in
    ''' TB_PRODUTO_ESTOQUE, with NULL demands returned as 0.
    ''' </summary>
    Public Shared Function BuscaDemanda(ByVal sCodLoja As String) As String

        Dim strComando As String = ""

        sCodLoja = EscapaTexto(sCodLoja)

        ' Only the store filters this query, so the result has one row for each TB_PRODUTO_ESTOQUE
        ' row of that store.
        strComando = " SELECT " & vbCrLf & _
                     " COD_PRODUTO, " & vbCrLf & _
                     " ISNULL(QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf & _
                     " ISNULL(QTA_DEMANDA_INFORMADA,0) AS QTA_DEMANDA_INFORMADA " & vbCrLf & _
                     " FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " COD_LOJA = '" & sCodLoja & "' " & vbCrLf

        Return strComando

    End Function

    ''' <summary>
    ''' Selects the ECF (fiscal printer) daily summaries of one store for one DTA_ECF value:
    ''' terminal, serial number, counters, grand totals and value totals.
    ''' </summary>
    Public Shared Function BuscaEcf(ByVal sData As String, ByVal sLoja As String) As String

        Try
            sData = EscapaTexto(sData)
            sLoja = EscapaTexto(sLoja)
            ' Rows with a NULL NRO_SERIE are excluded. Totals and amounts come back as 0 when
            ' NULL, but the COO and sale-number ranges are returned as stored.
            Dim strComando As String = "SELECT DTA_ECF," & vbCrLf & _
                "   NRO_TERMINAL," & vbCrLf & _
                "   COD_LOJA," & vbCrLf & _
                "   NRO_SERIE," & vbCrLf & _
                "   DTA_REDUCAO," & vbCrLf & _
                "   NRO_REINICIO," & vbCrLf & _
                "   COO_INICIAL," & vbCrLf & _
                "   COO_FINAL," & vbCrLf & _
                "   COO_REDUCAOZ," & vbCrLf & _
                "   NRO_VENDA_INICIAL," & vbCrLf & _
                "   NRO_VENDA_FINAL," & vbCrLf & _
                "   ISNULL(NRO_GTINICIAL,0) AS NRO_GTINICIAL," & vbCrLf & _
                "   ISNULL(NRO_GTFINAL,0) AS NRO_GTFINAL," & vbCrLf & _
                "   ISNULL(VLR_BRUTO,0) AS VLR_BRUTO," & vbCrLf & _
                "   ISNULL(VLR_NAO_FISCAL,0) AS VLR_NAO_FISCAL," & vbCrLf & _
                "   ISNULL(QTD_CANCELADO,0) AS QTD_CANCELADO," & vbCrLf & _
                "   ISNULL(VLR_ACRESCIMO,0) AS VLR_ACRESCIMO," & vbCrLf & _
                "   ISNULL(VLR_CANCELAMENTO,0) AS VLR_CANCELAMENTO," & vbCrLf & _
                "   ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO," & vbCrLf & _
                "   NRO_REDUCAOZ" & vbCrLf & _
                " FROM TB_ECF (NOLOCK) " & vbCrLf & _
                "   WHERE COD_LOJA='" & sLoja & "' AND " & vbCrLf & _
                " DTA_ECF='" & sData & "' AND  NRO_SERIE IS NOT NULL" & vbCrLf

            Return strComando
        Catch ex As Exception
            ' A failure while building returns String.Empty, as in Brinde.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Selects the per-tax-rate breakdown (tax code, rate, sale value, ICMS value) from
    ''' TB_DADOS_ECF for one store, terminal and ECF date. Its keys match the NRO_TERMINAL and
    ''' DTA_ECF columns returned by BuscaEcf, so it can be called once for each row that BuscaEcf
    ''' returns.
    ''' </summary>
    Public Shared Function BuscaEcfDados(ByVal sLoja As String, ByVal sTerminal As String, ByVal sDataEcf As String) As String

        Try
            sLoja = EscapaTexto(sLoja)
            sTerminal = EscapaTexto(sTerminal)
            sDataEcf = EscapaTexto(sDataEcf)
            ' The text ends right after the closing quote of the date literal with no trailing
            ' line break. A caller that appends more SQL must start it with whitespace. Unlike
            ' BuscaEcf, VLR_VENDA and VLR_ICM are not wrapped in ISNULL, so they can come back
            ' NULL.
            Dim strComando As String = " SELECT DTA_ECF," & vbCrLf & _
                "    NRO_TERMINAL," & vbCrLf & _
                "    COD_LOJA," & vbCrLf & _
                "    NRO_SERIE," & vbCrLf & _
                "    COD_TRIBUTADO," & vbCrLf & _
                "    PER_TRIBUTACAO," & vbCrLf & _
                "    VLR_VENDA," & vbCrLf & _
                "    VLR_ICM" & vbCrLf & _
                " FROM TB_DADOS_ECF (NOLOCK) " & vbCrLf & _
                " WHERE COD_LOJA='" & sLoja & "' AND " & vbCrLf & _
                      "       NRO_TERMINAL='" & sTerminal & "' AND" & vbCrLf & _
                      "       DTA_ECF='" & sDataEcf & "'"

            Return strComando
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Selects a store's orders from TB_ENCOMENDAS whose last change falls on the day at the start
    ''' of sDtaFatura. sDtaFatura must begin with an eight-digit yyyymmdd day, because CONVERT style
    ''' 112 renders DTA_ULT_ALTERACAO in that form for the comparison.
    ''' </summary>
    Public Shared Function BuscaEncomenda(ByVal sCodLoja As String, ByVal sDtaFatura As String) As String

        Dim strComando As String = ""

        ' Only the store code is escaped up front; the date is cut and escaped inline below.
        sCodLoja = EscapaTexto(sCodLoja)

        ' Two cases are OR-ed for the same day. Orders with a client code are always returned.
        ' Orders with an empty client code are returned only while DTA_UP is NULL. Substring(0, 8)
        ' runs with no Try, so a null sDtaFatura, or one shorter than 8 characters, throws here
        ' and reaches the caller.
        strComando = " SELECT " & vbCrLf & _
                     " COD_PRODUTO, " & vbCrLf & _
                     " COD_CLIENTE, " & vbCrLf & _
                     " COD_LOJA, " & vbCrLf & _
                     " COD_DEPENDENTE, " & vbCrLf & _
                     " COD_CONSUMIDOR, " & vbCrLf & _
                     " ISNULL(QTD_ENCOMENDA,0) AS QTD_ENCOMENDA, " & vbCrLf & _
                     " DTA_ENCOMENDA, " & vbCrLf & _
                     " STS_ENCOMENDA, " & vbCrLf & _
                     " NRO_PEDIDO, " & vbCrLf & _
                     " ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDIDO, " & vbCrLf & _
                     " DSC_OBSERVACAO, " & vbCrLf & _
                     " ISNULL(QTD_ENTREGA,0) AS QTD_ENTREGA, " & vbCrLf & _
                     " COD_USUARIO, " & vbCrLf & _
                     " NRO_VENDA, " & vbCrLf & _
                     " ISNULL(VLR_VENDA,0) AS VLR_VENDA, " & vbCrLf & _
                     " DTA_PREVISTO, " & vbCrLf & _
                     " DTA_EMISSAO, " & vbCrLf & _
                     " DTA_ENTREGA, " & vbCrLf & _
                     " DTA_ULT_ALTERACAO " & vbCrLf & _
                     " FROM TB_ENCOMENDAS (NOLOCK) " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                     " ((CONVERT(VARCHAR,DTA_ULT_ALTERACAO,112) = '" & EscapaTexto(sDtaFatura.Substring(0, 8)) & "' AND COD_CLIENTE <> '' ) OR " & vbCrLf & _
                     "  (CONVERT(VARCHAR,DTA_ULT_ALTERACAO,112) = '" & EscapaTexto(sDtaFatura.Substring(0, 8)) & "' AND COD_CLIENTE = '' AND DTA_UP IS NULL)) " & vbCrLf

        Return strComando

    End Function

    ''' <summary>
    ''' Declared without an As clause, so its return type is Object, although the value returned is
    ''' always a String. It returns the delivery details (address, phones, payment method, card
    ''' brand, delivery date) of one quote, identified by store, quote number and quote date.
    ''' </summary>
    Public Shared Function BuscaEntrega(ByVal sCodLoja As String, ByVal sNroOrc As String, ByVal sDtOrc As String)

        Dim strComando As String = ""

        sCodLoja = EscapaTexto(sCodLoja)
        sNroOrc = EscapaTexto(sNroOrc)
        sDtOrc = EscapaTexto(sDtOrc)

        ' TB_ENTREGAS is read without the NOLOCK hint used by the other queries, so this read
        ' takes normal shared locks. NRO_ORCAMENTO and DTA_ORCAMENTO must match exactly.
        strComando = " SELECT " & vbCrLf & _
                     " COD_LOJA, " & vbCrLf & _
                     " DTA_ORCAMENTO, " & vbCrLf & _
                     " NRO_ORCAMENTO, " & vbCrLf & _
                     " DSC_VEICULO, " & vbCrLf & _
                     " DSC_ENDERECO, " & vbCrLf & _
                     " NRO_IMOVEL, " & vbCrLf & _
                     " DSC_COMPLEMENTO, " & vbCrLf & _
                     " NRO_CEP, " & vbCrLf & _
                     " DSC_BAIRRO, " & vbCrLf & _
                     " NRO_DDD, " & vbCrLf & _
                     " NRO_TELEFONE, " & vbCrLf & _
                     " DSC_MUNICIPIO, " & vbCrLf & _
                     " UF, " & vbCrLf & _
                     " DSC_REFERENCIA, " & vbCrLf & _
                     " NRO_CELULAR, " & vbCrLf & _
                     " COD_MEIO_PAGTO, " & vbCrLf & _
                     " DSC_BANDEIRA, " & vbCrLf & _
                     " DTA_ENTREGA " & vbCrLf & _
                     " FROM TB_ENTREGAS " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                     " NRO_ORCAMENTO = '" & sNroOrc & "' AND " & vbCrLf & _
                     " DTA_ORCAMENTO = '" & sDtOrc & "' " & vbCrLf

        Return strComando

    End Function

    ''' <summary>
    ''' Returns the financial titles of one store that belong to a single payment movement: sNroMov
    ''' is matched against NRO_PAGAMENTO and sDtMov against DTA_HRA_MOVIMENTACAO, not against the
    ''' title's own number or date.
    ''' </summary>
    Public Shared Function BuscaFinanceiro(ByVal sCodloja As String, ByVal sNroMov As String, ByVal sDtMov As String) As String

        sCodloja = EscapaTexto(sCodloja)
        sNroMov = EscapaTexto(sNroMov)
        sDtMov = EscapaTexto(sDtMov)

        ' The LEFT JOIN to TB_BANCO only matches banks with FLG_TIPO = 'A' and adds that bank's
        ' document number as NRO_CGCPF_CARTAO. Titles with no such bank still return, with that
        ' column NULL. The WHERE columns have no alias prefix.
        Dim strComando As String = " SELECT " & vbCrLf & _
                                   " FI.NRO_TITULO_FINANCEIRO, " & vbCrLf & _
                                   " FI.COD_RELACIONADO, " & vbCrLf & _
                                   " FI.COD_LOJA, " & vbCrLf & _
                                   " FI.DTA_TITULO_FINANCEIRO, " & vbCrLf & _
                                   " FI.DTA_VENCIMENTO, " & vbCrLf & _
                                   " FI.DTA_PAGAMENTO, " & vbCrLf & _
                                   " FI.STS_TITULO_FINANCEIRO, " & vbCrLf & _
                                   " FI.COD_CAIXA, " & vbCrLf & _
                                   " FI.DSC_OBSERVACAO, " & vbCrLf & _
                                   " ISNULL(FI.VLR_PAGAMENTO,0) AS VLR_PAGAMENTO, " & vbCrLf & _
                                   " ISNULL(FI.VLR_DESCONTO,0) AS VLR_DESCONTO, " & vbCrLf & _
                                   " FI.COD_PLANO_CONTAS, " & vbCrLf & _
                                   " FI.NRO_TITULO_GERADO, " & vbCrLf & _
                                   " ISNULL(FI.VLR_TITULO,0) AS VLR_TITULO, " & vbCrLf & _
                                   " ISNULL(FI.VLR_JUROS,0) AS VLR_JUROS, " & vbCrLf & _
                                   " ISNULL(FI.VLR_ACRESCIMO,0) AS VLR_ACRESCIMO, " & vbCrLf & _
                                   " ISNULL(FI.VLR_ENCARGOS,0) AS VLR_ENCARGOS, " & vbCrLf & _
                                   " FI.COD_ESTADO_TITULO, " & vbCrLf & _
                                   " FI.NRO_TITULO_BANCARIO, " & vbCrLf & _
                                   " FI.NRO_PEDIDO, " & vbCrLf & _
                                   " ISNULL(FI.VLR_PEDIDO,0) AS VLR_PEDIDO, " & vbCrLf & _
                                   " FI.FLG_DATA_FIXA, " & vbCrLf & _
                                   " FI.DTA_PAGAMENTO_ANTERIOR, " & vbCrLf & _
                                   " FI.DTA_EMISSAO, " & vbCrLf & _
                                   " FI.NRO_CGCPF, " & vbCrLf & _
                                   " FI.COD_BANCO, " & vbCrLf & _
                                   " FI.NRO_DOCUMENTO_PAGO, " & vbCrLf & _
                                   " FI.NRO_PARCELA, " & vbCrLf & _
                                   " FI.NRO_PARCELA_ATUAL, " & vbCrLf & _
                                   " FI.NRO_PERIODO, " & vbCrLf & _
                                   " FI.FLG_CTA, " & vbCrLf & _
                                   " FI.FLG_SERVICO, " & vbCrLf & _
                                   " FI.COD_SALDO, " & vbCrLf & _
                                   " FI.COD_BAIXA, " & vbCrLf & _
                                   " FI.NRO_PAGAMENTO, " & vbCrLf & _
                                   " FI.DTA_HRA_MOVIMENTACAO, " & vbCrLf & _
                                   " FI.IDE_SEQFIS, " & vbCrLf & _
                                   " FI.FLG_TITULO_FINANCEIRO, " & vbCrLf & _
                                   " FI.NRO_AGENCIA, " & vbCrLf & _
                                   " FI.NRO_CHEQUE, " & vbCrLf & _
                                   " FI.NRO_CONTA, " & vbCrLf & _
                                   " FI.NRO_AUTORIZACAO, " & vbCrLf & _
                                   " FI.NRO_PRACA, " & vbCrLf & _
                                   " FI.COD_TIPO_DOCUMENTO, " & vbCrLf & _
                                   " FI.NRO_DOCUMENTO, " & vbCrLf & _
                                   " FI.DDD_TELEFONE, " & vbCrLf & _
                                   " FI.NRO_TELEFONE, " & vbCrLf & _
                                   " FI.DSC_CARTAO, " & vbCrLf & _
                                   " FI.NRO_CONTROLE, " & vbCrLf & _
                                   " FI.COD_MOTIVO_ESTORNO, " & vbCrLf & _
                                   " FI.FLG_PAGAMENTO, " & vbCrLf & _
                                   " FI.FLG_BOLETO, " & vbCrLf & _
                                   " B.NRO_CGCPF AS NRO_CGCPF_CARTAO " & vbCrLf & _
                                   " FROM TB_TITULO_FINANCEIRO FI (NOLOCK) " & vbCrLf & _
                                   " LEFT OUTER JOIN TB_BANCO B (NOLOCK) ON " & vbCrLf & _
                                   " B.COD_BANCO = FI.COD_BANCO AND " & vbCrLf & _
                                   " B.FLG_TIPO = 'A' " & vbCrLf & _
                                   " WHERE " & vbCrLf & _
                                   " NRO_PAGAMENTO = '" & sNroMov & "' AND " & vbCrLf & _
                                   " DTA_HRA_MOVIMENTACAO = '" & sDtMov & "' AND " & vbCrLf & _
                                   " COD_LOJA = '" & sCodloja & "' " & vbCrLf

        Return strComando
    End Function

    ''' <summary>
    ''' Declared without an As clause, so it returns Object holding the query String. It builds the
    ''' item query for sale movements (FLG_MOVIMENTACAO = 'V') of one store, in one of two modes
    ''' chosen by sDtFinal below.
    ''' </summary>
    Public Shared Function BuscaItem(ByVal sNroVda As String, ByVal sDtVda As String, ByVal sCodloja As String, ByVal sDtFinal As String)

        ' Escaping sDtFinal also turns a null into an empty string. The mode test below therefore
        ' treats a null final date the same as an empty one.
        sNroVda = EscapaTexto(sNroVda)
        sDtVda = EscapaTexto(sDtVda)
        sCodloja = EscapaTexto(sCodloja)
        sDtFinal = EscapaTexto(sDtFinal)

        ' Enriches each TB_ITENS_MOVIMENTACAO row through left joins. Controlled-item and
        ' commission details are matched on the full item key (store, date, number, flag,
        ' sequence, product). Prescription items are reached through the sale (V.NRO_ORCAMENTO =
        ' IM.NRO_MOVIMENTACAO) and its quote, then matched by product and sequence. DSC_PRODUTO
        ' falls back from the item's text to the basic product's description and then to
        ' DESCONHECIDO. COD_MS prefers the controlled item over the product record. IDE_RECEITA2
        ' defaults to 1 and DSC_UNIDADE to UNIDADE. A joined table with several matching rows
        ' repeats the item row.
        Dim strComando As String = " SELECT " & vbCrLf & _
                                   "    IM.COD_LOJA," & vbCrLf & _
                                   "    IM.COD_PRODUTO," & vbCrLf & _
                                   "    IM.NRO_MOVIMENTACAO," & vbCrLf & _
                                   "    IM.FLG_MOVIMENTACAO," & vbCrLf & _
                                   "    CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) AS DTA_MOV," & vbCrLf & _
                                   "    IM.DTA_MOVIMENTACAO," & vbCrLf & _
                                   "    IM.COD_ENDERECO_PRODUTO," & vbCrLf & _
                                   "    IM.COD_LINHA_PRODUTO," & vbCrLf & _
                                   "    IM.COD_PROMOCAO," & vbCrLf & _
                                   "    IM.IDE_SEQFIS," & vbCrLf & _
                                   "    CASE WHEN ISNULL(IM.DSC_PRODUTO,'') = '' THEN ISNULL(PB.DSC_PRODUTO,'DESCONHECIDO') ELSE ISNULL(IM.DSC_PRODUTO,'') END DSC_PRODUTO ," & vbCrLf & _
                                   "    ISNULL(IM.PER_DESC_1,0) AS PER_DESC_1," & vbCrLf & _
                                   "    ISNULL(IM.PER_DESC_2,0) AS PER_DESC_2," & vbCrLf & _
                                   "    ISNULL(IM.PER_DESC_3,0) AS PER_DESC_3," & vbCrLf & _
                                   "    ISNULL(IM.VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf & _
                                   "    ISNULL(IM.VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf & _
                                   "    ISNULL(IM.VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf & _
                                   "    ISNULL(IM.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA," & vbCrLf & _
                                   "    ISNULL(IM.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL," & vbCrLf & _
                                   "    IM.COD_VENDEDOR," & vbCrLf & _
                                   "    ISNULL(IM.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf & _
                                   "    ISNULL(IM.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf & _
                                   "    ISNULL(IM.QTD_ESTOQUE,0) AS QTD_ESTOQUE, " & vbCrLf & _
                                   "    ISNULL(IM.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR," & vbCrLf & _
                                   "    IM.NRO_CRM," & vbCrLf & _
                                   "    IM.COD_OCORRENCIA_ESTOQUE," & vbCrLf & _
                                   "    IM.FLG_PREMIO," & vbCrLf & _
                                   "    IM.STS_ITEM_MOVIMENTACAO," & vbCrLf & _
                                   "    IM.DIA_DURACAO," & vbCrLf & _
                                   "    IM.DTA_DURACAO," & vbCrLf & _
                                   "    IM.IDE_MAQUINA," & vbCrLf & _
                                   "    ISNULL(IM.VLR_PMU,0) AS VLR_PMU," & vbCrLf & _
                                   "    ISNULL(IM.VLR_COMPRA,0) AS VLR_COMPRA," & vbCrLf & _
                                   "    IM.QTD_EMBALAGEM," & vbCrLf & _
                                   "    IM.DSC_CLASSIFICACAO," & vbCrLf & _
                                   "    IM.NRO_CFOP," & vbCrLf & _
                                   "    ISNULL(IM.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
                                   "    IM.COD_TRIBUTACAO," & vbCrLf & _
                                   "    IM.COD_UNIDADE," & vbCrLf & _
                                   "    IM.COD_SITUACAO," & vbCrLf & _
                                   "    ISNULL(IM.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf & _
                                   "    ISNULL(IM.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf & _
                                   "    ISNULL(IM.VLR_ICMS,0) AS VLR_ICMS," & vbCrLf & _
                                   "    IM.COD_MVA," & vbCrLf & _
                                   "    ISNULL(IM.VLR_MVA,0) AS VLR_MVA," & vbCrLf & _
                                   "    IM.NRO_CGCPF," & vbCrLf & _
                                   "    ISNULL(IM.QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf & _
                                   "    ISNULL(IM.QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf & _
                                   "    ISNULL(IM.QTD_RECEBIDO,0) AS QTD_RECEBIDO," & vbCrLf & _
                                   "    IM.COD_ORIGEM," & vbCrLf & _
                                   "    IM.FLG_CGCPF," & vbCrLf & _
                                   "    IM.DSC_OPERACAO," & vbCrLf & _
                                   "    IM.COD_PIS," & vbCrLf & _
                                   "    IM.FLG_PIS," & vbCrLf & _
                                   "    IM.COD_COFINS," & vbCrLf & _
                                   "    IM.FLG_COFINS," & vbCrLf & _
                                   "    IM.FLG_OPERACAO," & vbCrLf & _
                                   "    ISNULL(IM.VLR_BASE,0) AS VLR_BASE," & vbCrLf & _
                                   "    ISNULL(IM.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO," & vbCrLf & _
                                   "    IM.FLG_PRIMEIRO," & vbCrLf & _
                                   "    IM.FLG_CONTROLE," & vbCrLf & _
                                   "    IM.NRO_LOTE AS NRO_LOTE_MOV," & vbCrLf & _
                                   "    IM.DTA_ULT_ALTERACAO," & vbCrLf & _
                                   "    IM.COD_ADMINISTRADOR," & vbCrLf & _
                                   "    IM.FLG_KIT," & vbCrLf & _
                                   "    ISNULL(IM.VLR_TROCA, 0) AS VLR_TROCA," & vbCrLf & _
                                   "    IM.FLG_TROCA," & vbCrLf & _
                                   "    IM.CURVA_ABCQ," & vbCrLf & _
                                   "    IM.CURVA_ABCV," & vbCrLf & _
                                   "    IM.CURVA_RANKQ," & vbCrLf & _
                                   "    IM.CURVA_RANKV," & vbCrLf & _
                                   "    ISNULL(IM.VLR_FCP,0) AS VLR_FCP," & vbCrLf & _
                                   "    ISNULL(IM.VLR_OUTROS,0) AS VLR_OUTROS," & vbCrLf & _
                                   "    ISNULL(IM.VLR_FRETE,0) AS VLR_FRETE," & vbCrLf & _
                                   "    ISNULL(IM.VLR_DESPESAS,0) AS VLR_DESPESAS," & vbCrLf & _
                                   "    ISNULL(IM.VLR_SUBSTITUICAO_RETIDA ,0) AS VLR_SUBSTITUICAO_RETIDA ," & vbCrLf & _
                                   "    ISNULL(IM.VLR_ICMS_RETIDA ,0) AS VLR_ICMS_RETIDA ," & vbCrLf & _
                                   "    ISNULL(IM.VLR_ICMS_SUBSTITUTO ,0) AS VLR_ICMS_SUBSTITUTO ," & vbCrLf & _
                                   "    ISNULL(IC.COD_MS, C.COD_MS) AS COD_MS," & vbCrLf & _
                                   "    IM.DTA_VENCIMENTO, " & vbCrLf & _
                                   "    IM.DTA_FABRICACAO, " & vbCrLf & _
                                   "    IC.DTA_RECEITA," & vbCrLf & _
                                   "    IC.COD_CID," & vbCrLf & _
                                   "    IC.COD_TIPO_DOCUMENTO," & vbCrLf & _
                                   "    IC.COD_ORGAO," & vbCrLf & _
                                   "    IC.DSC_PACIENTE," & vbCrLf & _
                                   "    IC.DSC_NOTIFICACAO," & vbCrLf & _
                                   "    IC.NRO_DOCUMENTO," & vbCrLf & _
                                   "    IC.COD_UF," & vbCrLf & _
                                   "    IC.NRO_IDADE," & vbCrLf & _
                                   "    IC.FLG_SEXO," & vbCrLf & _
                                   "    IC.FLG_PROLONGADO," & vbCrLf & _
                                   "    IC.DSC_OBSERVACAO," & vbCrLf & _
                                   "    IC.DSC_COMPRADOR," & vbCrLf & _
                                   "    IC.QTD_RECEITA," & vbCrLf & _
                                   "    IC.NRO_LOTE," & vbCrLf & _
                                   "    IC.NRO_CEP," & vbCrLf & _
                                   "    IC.NOME_LOGRADOURO," & vbCrLf & _
                                   "    IC.NRO_IMOVEL," & vbCrLf & _
                                   "    IC.BAIRRO," & vbCrLf & _
                                   "    IC.MUNICIPIO," & vbCrLf & _
                                   "    IC.NRO_FONE," & vbCrLf & _
                                   "    ICM.FLG_PRODUTO_QUANTIDADE, " & vbCrLf & _
                                   "    ICM.FLG_TAXA_CARTAO," & vbCrLf & _
                                   "    ICM.FLG_CARTAO," & vbCrLf & _
                                   "    ISNULL(ICM.NRO_DIAS_CARTAO,0) AS NRO_DIAS_CARTAO," & vbCrLf & _
                                   "    ICM.COD_RESPONSAVEL," & vbCrLf & _
                                   "    ISNULL(ICM.PER_RESPONSAVEL,0) AS PER_RESPONSAVEL," & vbCrLf & _
                                   "    ICM.FLG_SOBRE_PROMOCAO," & vbCrLf & _
                                   "    ICM.DSC_FORMA_PAGTO," & vbCrLf & _
                                   "    ISNULL(ICM.PER_MARGEM,0) AS PER_MARGEM," & vbCrLf & _
                                   "    ISNULL(ICM.PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf & _
                                   "    ISNULL(ICM.PER_ENDERECO,0) AS PER_ENDERECO," & vbCrLf & _
                                   "    ICM.STS_COMISSAO, " & vbCrLf & _
                                   " IR.NRO_ORCAMENTO, " & vbCrLf & _
                                   " IR.DTA_ORCAMENTO, " & vbCrLf & _
                                   " IR.DTA_RECEITA AS DTA_RECEITA2, " & vbCrLf & _
                                   " IR.DSC_NOTIFICACAO AS DSC_NOTIFICACAO2, " & vbCrLf & _
                                   " IR.DSC_COMPRADOR AS DSC_COMPRADOR2, " & vbCrLf & _
                                   " IR.NRO_DOCUMENTO AS NRO_DOCUMENTO2, " & vbCrLf & _
                                   " IR.FLG_SEXO AS FLG_SEXO2, " & vbCrLf & _
                                   " IR.DSC_PACIENTE AS DSC_PACIENTE2, " & vbCrLf & _
                                   " IR.COD_CID AS COD_CID2, " & vbCrLf & _
                                   " IR.FLG_PROLONGADO AS FLG_PROLONGADO2, " & vbCrLf & _
                                   " IR.NRO_IDADE AS NRO_IDADE2, " & vbCrLf & _
                                   " IR.COD_UF AS COD_UF2, " & vbCrLf & _
                                   " IR.COD_ORGAO AS COD_ORGAO2, " & vbCrLf & _
                                   " IR.COD_TIPO_DOCUMENTO AS COD_TIPO_DOCUMENTO2, " & vbCrLf & _
                                   " ISNULL(IR.QTD_RECEITA,0) AS QTD_RECEITA2, " & vbCrLf & _
                                   " IR.COD_CLIENTE AS COD_CLIENTE2, " & vbCrLf & _
                                   " IR.COD_DEPENDENTE AS COD_DEPENDENTE2, " & vbCrLf & _
                                   " IR.NRO_CEP AS NRO_CEP2, " & vbCrLf & _
                                   " IR.NOME_LOGRADOURO AS NOME_LOGRADOURO2, " & vbCrLf & _
                                   " IR.NRO_IMOVEL AS NRO_MOVEL2, " & vbCrLf & _
                                   " IR.BAIRRO AS BAIRRO2, " & vbCrLf & _
                                   " IR.MUNICIPIO AS MUNICIPIO2, " & vbCrLf & _
                                   " IR.NRO_FONE AS NRO_FONE2, " & vbCrLf & _
                                   " IR.DSC_OBSERVACAO AS DSC_OBSERVACAO2, " & vbCrLf & _
                                   " ISNULL(IDE_RECEITA,1) AS IDE_RECEITA2, " & vbCrLf & _
                                   " ISNULL(U.DSC_UNIDADE,'UNIDADE') AS DSC_UNIDADE " & vbCrLf & _
                                   " FROM TB_ITENS_MOVIMENTACAO IM (NOLOCK) " & vbCrLf & _
                                   "    LEFT OUTER JOIN TB_ITENS_CONTROLADO IC (NOLOCK) " & vbCrLf & _
                                   "      ON IC.COD_LOJA = IM.COD_LOJA " & vbCrLf & _
                                   "      AND IC.DTA_MOVIMENTACAO =   IM.DTA_MOVIMENTACAO" & vbCrLf & _
                                   "      AND IC.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO " & vbCrLf & _
                                   "      AND IC.FLG_MOVIMENTACAO = IM.FLG_MOVIMENTACAO " & vbCrLf & _
                                   "      AND IC.IDE_SEQFIS = IM.IDE_SEQFIS        " & vbCrLf & _
                                   "      AND IC.COD_PRODUTO  = IM.COD_PRODUTO      " & vbCrLf & _
                                   "   LEFT OUTER JOIN TB_ITENS_COMISSAO ICM (NOLOCK) " & vbCrLf & _
                                   "      ON ICM.COD_LOJA = IM.COD_LOJA " & vbCrLf & _
                                   "      AND ICM.DTA_MOVIMENTACAO =   IM.DTA_MOVIMENTACAO" & vbCrLf & _
                                   "      AND ICM.NRO_MOVIMENTACAO = IM.NRO_MOVIMENTACAO " & vbCrLf & _
                                   "      AND ICM.FLG_MOVIMENTACAO = IM.FLG_MOVIMENTACAO " & vbCrLf & _
                                   "      AND ICM.IDE_SEQFIS = IM.IDE_SEQFIS        " & vbCrLf & _
                                   "      AND ICM.COD_PRODUTO  = IM.COD_PRODUTO      " & vbCrLf & _
                                   " LEFT OUTER JOIN TB_CONTROLADO C (NOLOCK) ON " & vbCrLf & _
                                   " C.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                                   " C.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                                   " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON " & vbCrLf & _
                                   " V.COD_LOJA = IM.COD_LOJA AND " & vbCrLf & _
                                   " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND " & vbCrLf & _
                                   " V.NRO_ORCAMENTO = IM.NRO_MOVIMENTACAO " & vbCrLf & _
                                   " LEFT OUTER JOIN TB_ORCAMENTOS O (NOLOCK) ON " & vbCrLf & _
                                   " O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND " & vbCrLf & _
                                   " O.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND " & vbCrLf & _
                                   " O.COD_LOJA = V.COD_LOJA " & vbCrLf & _
                                   " LEFT OUTER JOIN TB_ITENS_RECEITA IR (NOLOCK) ON " & vbCrLf & _
                                   " IR.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " & vbCrLf & _
                                   " IR.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " & vbCrLf & _
                                   " IR.COD_LOJA = O.COD_LOJA AND " & vbCrLf & _
                                   " IR.COD_PRODUTO = IM.COD_PRODUTO AND " & vbCrLf & _
                                   " IR.IDE_SEQFIS = IM.IDE_SEQFIS " & vbCrLf & _
                                   " LEFT OUTER JOIN TB_UNIDADE U (NOLOCK) ON " & vbCrLf & _
                                   " U.COD_UNIDADE = IM.COD_UNIDADE " & vbCrLf & _
                                   " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf & _
                                   " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf & _
                                   " WHERE  " & vbCrLf & _
                                   " IM.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf & _
                                   " IM.COD_LOJA = '" & sCodloja & "'  " & vbCrLf

        ' Range mode: when a final date is given, every sale item of the store whose
        ' DTA_MOVIMENTACAO lies between sDtVda and sDtFinal, both ends included, is returned and
        ' sNroVda is ignored. For example, sDtFinal empty or null switches to the single-sale
        ' branch instead.
        If sDtFinal <> String.Empty Then
            strComando &= " AND IM.DTA_MOVIMENTACAO >= '" & sDtVda & "'  " & vbCrLf & _
                          " AND IM.DTA_MOVIMENTACAO <= '" & sDtFinal & "'  " & vbCrLf
        Else
            ' Single-sale mode: the movement number and its exact date-time both have to match, so
            ' only the items of that one sale are returned.
            strComando &= " AND IM.NRO_MOVIMENTACAO = '" & sNroVda & "'  " & vbCrLf & _
                          " AND IM.DTA_MOVIMENTACAO = '" & sDtVda & "'  " & vbCrLf
        End If

        Return strComando
    End Function

#End Region
End Class
