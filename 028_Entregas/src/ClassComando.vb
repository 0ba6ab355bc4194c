' Builds SQL Server statement text for recording and listing sale deliveries, and for the
' cash-register rows tied to them. No method here opens a connection or runs anything; each
' returns a string for a caller to execute. An empty optional value becomes the bare literal NULL,
' and any other value is wrapped in single quotes after TrataAspas doubles its apostrophes.
' Entregas returns a three-statement batch whose result sets arrive in a fixed order, while
' Pagamento and Produto fetch the same kinds of rows for a single sale. InsertMovimentacaoCaixa
' and UpdateVlrCaixa rewrite the fields of the object they receive into those SQL literals before
' concatenating them, and Entregador expects the caller to bind a parameter instead of embedding
' values.
Imports Almevik.ClassEstrutura
Imports Auxiliares
Imports Almevik

''' <summary>
''' All members are Shared, so there is no per-instance state; the one shared field is read only
''' while InsertMovimentacaoCaixa builds its occurrence insert.
''' </summary>
Public Class ClassComando

    ''' <summary>
    ''' Shared by all calls; its DToS turns the DTA_FATURAMENTO value of Publicas.drEmpresa into the
    ''' text written to DTA_OCORRENCIA.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data

    ''' <summary>
    ''' Returns an UPDATE for the TB_VENDAS row keyed by sale number, sale date-time and store. Any
    ''' of the five status arguments may be empty to clear its column. The three key arguments are
    ''' always quoted, so an empty key yields '' and matches only rows whose key is an empty string.
    ''' </summary>
    Public Shared Function AtualizaEntrega(ByVal sNroVda As String, ByVal sDtVda As String, ByVal sCodLoja As String, ByVal sCodEntregador As String, ByVal sCodLiberado As String, ByVal sDtLiberado As String, ByVal sCodRecebido As String, ByVal sDtRecebido As String) As String

        ' VB string equality treats Nothing as equal to String.Empty, so a Nothing argument also
        ' becomes NULL here and in the four checks below.
        If sCodEntregador = String.Empty Then
            sCodEntregador = "NULL"
        Else
            ' Example: A'B becomes 'A''B', which SQL Server reads back as A'B.
            sCodEntregador = "'" & TrataAspas(sCodEntregador) & "'"
        End If

        If sCodLiberado = String.Empty Then
            sCodLiberado = "NULL"
        Else
            sCodLiberado = "'" & TrataAspas(sCodLiberado) & "'"
        End If

        ' Date text is embedded as given, with no parsing or reformatting on this side.
        If sDtLiberado = String.Empty Then
            sDtLiberado = "NULL"
        Else
            sDtLiberado = "'" & TrataAspas(sDtLiberado) & "'"
        End If

        If sCodRecebido = String.Empty Then
            sCodRecebido = "NULL"
        Else
            sCodRecebido = "'" & TrataAspas(sCodRecebido) & "'"
        End If

        If sDtRecebido = String.Empty Then
            sDtRecebido = "NULL"
        Else
            sDtRecebido = "'" & TrataAspas(sDtRecebido) & "'"
        End If

        ' DTA_ULT_ALTERACAO takes the server clock, not the caller's. Every status column is
        ' written on each call, so passing empty for a value the row already holds resets it to
        ' NULL.
        AtualizaEntrega = " UPDATE TB_VENDAS SET  " &
                             "DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                             " COD_ENTREGADOR = " & sCodEntregador & ", " & vbCrLf &
                             " COD_USUARIO_LIBERADO = " & sCodLiberado & ", " & vbCrLf &
                             " DTA_LIBERADO = " & sDtLiberado & ", " & vbCrLf &
                             " COD_USUARIO_RECEBIDO = " & sCodRecebido & ", " & vbCrLf &
                             " DTA_RECEBIDO = " & sDtRecebido

        ' All three keys must match; a key set that matches nothing simply updates zero rows, with
        ' no error raised by the statement itself.
        AtualizaEntrega &= " WHERE " & vbCrLf &
                         " NRO_VENDA = '" & TrataAspas(sNroVda) & "' AND " & vbCrLf &
                         " DTA_HRA_VENDA = '" & TrataAspas(sDtVda) & "' AND " & vbCrLf &
                         " COD_LOJA = '" & TrataAspas(sCodLoja) & "' " & vbCrLf

    End Function

    ''' <summary>
    ''' Builds three SELECTs separated only by line breaks, so executing the batch yields three
    ''' result sets in this order: delivery sales, their payments, and controlled sale movements.
    ''' All three are for one store and the inclusive date-time range sDtInicio to sDtFinal, and
    ''' callers must consume the sets in that order.
    ''' </summary>
    Public Shared Function Entregas(ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sStReg As String) As String


        ' CONVERT style 112 gives yyyymmdd text next to each full date-time, and NULL money
        ' columns come back as 0. In the phone columns RTRIM removes the added space, so DDD 11
        ' and number 5555 give 115555; a NULL on either side counts as empty.
        Entregas = " SELECT" & vbCrLf &
                    " V.NRO_VENDA," & vbCrLf &
                    " V.DTA_HRA_VENDA," & vbCrLf &
                    " CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) AS DTA_HRA_VENDA2," & vbCrLf &
                    " V.COD_LOJA," & vbCrLf &
                    " V.COD_CAIXA," & vbCrLf &
                    " V.DTA_LIBERADO," & vbCrLf &
                    " V.DTA_RECEBIDO," & vbCrLf &
                    " V.COD_USUARIO_LIBERADO," & vbCrLf &
                    " V.COD_USUARIO_RECEBIDO," & vbCrLf &
                    " ISNULL(V.VLR_VENDA,0) AS VLR_VENDA," & vbCrLf &
                    " ISNULL(V.VLR_TROCO,0) AS VLR_TROCO," & vbCrLf &
                    " ISNULL(V.VLR_SERVICO,0) AS VLR_SERVICO," & vbCrLf &
                    " C.NOME_FANTASIA," & vbCrLf &
                    " C.NOME_LOGRADOURO," & vbCrLf &
                    " C.NRO_IMOVEL," & vbCrLf &
                    " C.MUNICIPIO," & vbCrLf &
                    " RTRIM(LTRIM(ISNULL(C.NRO_DDD,'') + ' ')) + ISNULL(C.NRO_FONE,'') AS NRO_FONE," & vbCrLf &
                    " E.DSC_ENDERECO," & vbCrLf &
                    " E.NRO_IMOVEL," & vbCrLf &
                    " RTRIM(LTRIM(ISNULL(E.NRO_DDD,'') + ' ')) + ISNULL(E.NRO_TELEFONE,'') AS NRO_FONE_ENTREGA," & vbCrLf &
                    " E.DTA_ENTREGA, " & vbCrLf &
                    " CONVERT(VARCHAR,E.DTA_ENTREGA,112) AS DTA_ENTREGA2, " & vbCrLf &
                    " V.COD_USUARIO_LIBERADO," & vbCrLf &
                    " V.COD_USUARIO_RECEBIDO," & vbCrLf &
                    " V.COD_ENTREGADOR," & vbCrLf &
                    " SE.DSC_USUARIO_SISTEMA AS DSC_ENTREGADOR," & vbCrLf &
                    " V.COD_USUARIO_LIBERADO," & vbCrLf &
                    " SL.DSC_USUARIO_SISTEMA As DSC_LIBERADO," & vbCrLf &
                    " V.COD_USUARIO_RECEBIDO," & vbCrLf &
                    " SR.DSC_USUARIO_SISTEMA  As DSC_RECEBIDO," & vbCrLf &
                    " ISNULL(DC.STS_CAIXA,'') AS STS_CAIXA, " & vbCrLf &
                    " V.NRO_ORCAMENTO, " & vbCrLf &
                    " V.DTA_ORCAMENTO " & vbCrLf

        ' Every join is LEFT OUTER, but the WHERE test E.COD_LOJA IS NOT NULL drops sales with no
        ' TB_ENTREGAS row matched by budget number, budget date and store. Customer data comes
        ' through the TB_DADOS_VENDAS row flagged 'I', and the three TB_USUARIO_SISTEMA aliases
        ' resolve deliverer, releaser and receiver names separately. NOLOCK hints read without
        ' shared locks, so uncommitted changes may be returned.
        Entregas &= " FROM TB_VENDAS V (NOLOCK)" & vbCrLf &
                     " LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) On" & vbCrLf &
                     " DV.COD_LOJA = V.COD_LOJA And" & vbCrLf &
                     " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA And" & vbCrLf &
                     " DV.NRO_VENDA = V.NRO_VENDA And" & vbCrLf &
                     " DV.FLG_DADOS_VENDAS = 'I'" & vbCrLf &
                     " LEFT OUTER JOIN TB_ENTREGAS E (NOLOCK) ON" & vbCrLf &
                     " E.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND" & vbCrLf &
                     " E.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND" & vbCrLf &
                     " E.COD_LOJA = V.COD_LOJA" & vbCrLf &
                     " LEFT OUTER JOIN TB_CLIENTE C (NOLOCK) ON" & vbCrLf &
                     " C.COD_CLIENTE = DV.COD_CLIENTE" & vbCrLf &
                     " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS (NOLOCK) ON" & vbCrLf &
                     " CS.COD_CLIENTE = C.COD_CLIENTE AND" & vbCrLf &
                     " CS.COD_CONSUMIDOR = DV.COD_CONSUMIDOR" & vbCrLf &
                     " LEFT OUTER JOIN TB_USUARIO_SISTEMA SE (NOLOCK) ON" & vbCrLf &
                     " SE.COD_USUARIO_SISTEMA = V.COD_ENTREGADOR" & vbCrLf &
                     " LEFT OUTER JOIN TB_USUARIO_SISTEMA SL (NOLOCK) ON" & vbCrLf &
                     " SL.COD_USUARIO_SISTEMA = V.COD_USUARIO_LIBERADO" & vbCrLf &
                     " LEFT OUTER JOIN TB_USUARIO_SISTEMA SR (NOLOCK) ON" & vbCrLf &
                     " SR.COD_USUARIO_SISTEMA = V.COD_USUARIO_RECEBIDO" & vbCrLf &
                     " LEFT OUTER JOIN TB_DADOS_CAIXA DC (NOLOCK) ON" & vbCrLf &
                     " DC.COD_LOJA = V.COD_LOJA AND " & vbCrLf &
                     " DC.COD_USUARIO_SISTEMA = V.COD_CAIXA" & vbCrLf &
                     " WHERE" & vbCrLf &
                     " E.COD_LOJA IS NOT NULL AND" & vbCrLf &
                     " V.DTA_HRA_VENDA >= '" & TrataAspas(sDtInicio) & "' AND" & vbCrLf &
                     " V.DTA_HRA_VENDA <= '" & TrataAspas(sDtFinal) & "' AND" & vbCrLf &
                     " V.COD_LOJA = '" & TrataAspas(sCodLoja) & "' " & vbCrLf

        ' Only "A" narrows the list, to sales whose DTA_RECEBIDO is still NULL; any other sStReg,
        ' empty included, also lists received sales. This clause has to land after the store
        ' filter and before ORDER BY.
        If sStReg = "A" Then
            Entregas &= " AND V.DTA_RECEBIDO IS NULL" & vbCrLf
        End If

        ' SQL Server sorts NULL lowest, so with DESC released sales come newest release first and
        ' unreleased ones last. Within equal release and receipt dates, older sales come first.
        Entregas &= " ORDER BY V.DTA_LIBERADO DESC, V.DTA_RECEBIDO DESC, V.DTA_HRA_VENDA ASC, V.NRO_VENDA ASC" & vbCrLf

        ' Payments are matched to sales by store, by NRO_PAGAMENTO equal to NRO_VENDA and by
        ' DTA_HRA_MOVIMENTACAO equal to DTA_HRA_VENDA. The same E.COD_LOJA IS NOT NULL test keeps
        ' only payments of sales that have a delivery, and COD_WEB is NULL when the payment method
        ' has no TB_MEIOS_PAGTO row.
        Entregas &= " SELECT" & vbCrLf &
                    " P.NRO_PAGAMENTO," & vbCrLf &
                    " P.COD_LOJA, " & vbCrLf &
                    " CONVERT(VARCHAR,P.DTA_HRA_MOVIMENTACAO,112) AS DTA_PAGAMENTO," & vbCrLf &
                    " P.DTA_HRA_MOVIMENTACAO," & vbCrLf &
                    " P.VLR_PAGAMENTO," & vbCrLf &
                    " P.COD_MEIO_PAGAMENTO," & vbCrLf &
                    " MP.COD_WEB" & vbCrLf &
                    " FROM TB_PAGAMENTOS P (NOLOCK)" & vbCrLf &
                    " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON" & vbCrLf &
                    " V.COD_LOJA = P.COD_LOJA AND" & vbCrLf &
                    " V.DTA_HRA_VENDA = P.DTA_HRA_MOVIMENTACAO AND" & vbCrLf &
                    " V.NRO_VENDA = P.NRO_PAGAMENTO" & vbCrLf &
                    " LEFT OUTER JOIN TB_ENTREGAS E (NOLOCK) ON" & vbCrLf &
                    " E.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND" & vbCrLf &
                    " E.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND" & vbCrLf &
                    " E.COD_LOJA = V.COD_LOJA" & vbCrLf &
                    " LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON" & vbCrLf &
                    " MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO" & vbCrLf &
                    " WHERE" & vbCrLf &
                    " E.COD_LOJA IS NOT NULL AND" & vbCrLf &
                    " P.COD_LOJA = '" & TrataAspas(sCodLoja) & "' AND" & vbCrLf &
                    " P.DTA_HRA_MOVIMENTACAO >= '" & TrataAspas(sDtInicio) & "' AND" & vbCrLf &
                    " P.DTA_HRA_MOVIMENTACAO <= '" & TrataAspas(sDtFinal) & "' " & vbCrLf

        ' Sorting by sale date-time and number keeps each sale's payments together, ascending like
        ' the tie-break order of the first result set.
        Entregas &= " ORDER BY V.DTA_HRA_VENDA, V.NRO_VENDA" & vbCrLf

        ' One row per controlled sale movement: GROUP BY collapses a movement's item rows, and
        ' only items with FLG_CONTROLE 'S' count, a NULL flag counting as 'N'. This set has no
        ' delivery filter, so it can include sales absent from the first set.
        Entregas &= " SELECT " & vbCrLf &
                    " NRO_MOVIMENTACAO, " & vbCrLf &
                    " DTA_MOVIMENTACAO, " & vbCrLf &
                    " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AS DTA_MOVIMENTACAO2, " & vbCrLf &
                    " COD_LOJA " & vbCrLf &
                    " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                    " DTA_MOVIMENTACAO >= '" & TrataAspas(sDtInicio) & "' AND" & vbCrLf &
                    " DTA_MOVIMENTACAO <= '" & TrataAspas(sDtFinal) & "' AND " & vbCrLf &
                    " COD_LOJA = '" & TrataAspas(sCodLoja) & "' AND " & vbCrLf &
                    " ISNULL(FLG_CONTROLE,'N') = 'S' " & vbCrLf &
                    " GROUP BY NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA  " & vbCrLf


    End Function

    ''' <summary>
    ''' Returns an IF NOT EXISTS batch. It inserts one TB_CAIXA row unless a row with the same
    ''' store, sale date-time, movement type and payment method already exists; in that case it
    ''' records a TB_OCORRENCIA row instead. Any exception while building yields String.Empty, which
    ''' callers must treat as no statement. When TB_CAIXA is a class, the caller's object keeps the
    ''' quoted forms, so passing it to a second call quotes its values twice.
    ''' </summary>
    Public Shared Function InsertMovimentacaoCaixa(ByVal strCaixa As TB_CAIXA) As String

        Try
            ' Each field is rewritten in place: Nothing or empty becomes the literal NULL and
            ' anything else is quoted, so the concatenation below adds no quotes of its own.
            If IsNothing(strCaixa.sCOD_CAIXA) OrElse strCaixa.sCOD_CAIXA = String.Empty Then
                strCaixa.sCOD_CAIXA = "NULL"
            Else
                strCaixa.sCOD_CAIXA = "'" & TrataAspas(strCaixa.sCOD_CAIXA) & "'"
            End If
            If IsNothing(strCaixa.sCOD_CLIENTE) OrElse strCaixa.sCOD_CLIENTE = String.Empty Then
                strCaixa.sCOD_CLIENTE = "NULL"
            Else
                strCaixa.sCOD_CLIENTE = "'" & TrataAspas(strCaixa.sCOD_CLIENTE) & "'"
            End If
            If IsNothing(strCaixa.sCOD_LOJA) OrElse strCaixa.sCOD_LOJA = String.Empty Then
                strCaixa.sCOD_LOJA = "NULL"
            Else
                strCaixa.sCOD_LOJA = "'" & TrataAspas(strCaixa.sCOD_LOJA) & "'"
            End If
            If IsNothing(strCaixa.sCOD_MEIO_PAGAMENTO) OrElse strCaixa.sCOD_MEIO_PAGAMENTO = String.Empty Then
                strCaixa.sCOD_MEIO_PAGAMENTO = "NULL"
            Else
                strCaixa.sCOD_MEIO_PAGAMENTO = "'" & TrataAspas(strCaixa.sCOD_MEIO_PAGAMENTO) & "'"
            End If

            If IsNothing(strCaixa.sDSC_MOVCAIXA) OrElse strCaixa.sDSC_MOVCAIXA = String.Empty Then
                strCaixa.sDSC_MOVCAIXA = "NULL"
            Else
                strCaixa.sDSC_MOVCAIXA = "'" & TrataAspas(strCaixa.sDSC_MOVCAIXA) & "'"
            End If
            If IsNothing(strCaixa.sDTA_HRA_MOVCAIXA) OrElse strCaixa.sDTA_HRA_MOVCAIXA = String.Empty Then
                strCaixa.sDTA_HRA_MOVCAIXA = "NULL"
            Else
                strCaixa.sDTA_HRA_MOVCAIXA = "'" & TrataAspas(strCaixa.sDTA_HRA_MOVCAIXA) & "'"
            End If

            If IsNothing(strCaixa.sDTA_HRA_VENDA) OrElse strCaixa.sDTA_HRA_VENDA = String.Empty Then
                strCaixa.sDTA_HRA_VENDA = "NULL"
            Else
                strCaixa.sDTA_HRA_VENDA = "'" & TrataAspas(strCaixa.sDTA_HRA_VENDA) & "'"
            End If
            If IsNothing(strCaixa.sNRO_MOVCAIXA) OrElse strCaixa.sNRO_MOVCAIXA = String.Empty Then
                strCaixa.sNRO_MOVCAIXA = "NULL"
            Else
                strCaixa.sNRO_MOVCAIXA = "'" & TrataAspas(strCaixa.sNRO_MOVCAIXA) & "'"
            End If
            If IsNothing(strCaixa.sTIPO_MOVCAIXA) OrElse strCaixa.sTIPO_MOVCAIXA = String.Empty Then
                strCaixa.sTIPO_MOVCAIXA = "NULL"
            Else
                strCaixa.sTIPO_MOVCAIXA = "'" & TrataAspas(strCaixa.sTIPO_MOVCAIXA) & "'"
            End If

            ' The flag alone decides the pair. An empty flag forces COD_RELACIONADO to NULL
            ' whatever it held, and a set flag quotes COD_RELACIONADO even when it is empty or
            ' Nothing, giving ''.
            If IsNothing(strCaixa.sFLG_RELACIONADO) OrElse strCaixa.sFLG_RELACIONADO = String.Empty Then
                strCaixa.sCOD_RELACIONADO = "NULL"
                strCaixa.sFLG_RELACIONADO = "NULL"

            Else
                strCaixa.sCOD_RELACIONADO = "'" & TrataAspas(strCaixa.sCOD_RELACIONADO) & "'"
                strCaixa.sFLG_RELACIONADO = "'" & TrataAspas(strCaixa.sFLG_RELACIONADO) & "'"
            End If


            ' Under SQL Server's default ANSI_NULLS a comparison with NULL is never true. If any
            ' of these four fields became NULL above, no existing row matches and the insert
            ' branch runs.
            InsertMovimentacaoCaixa = " IF NOT EXISTS (SELECT NRO_MOVCAIXA FROM TB_CAIXA " & vbCrLf &
                              vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE " & vbCrLf &
                              vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_LOJA = " & strCaixa.sCOD_LOJA & " AND " & vbCrLf &
                              vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   DTA_HRA_VENDA = " & strCaixa.sDTA_HRA_VENDA & " AND " & vbCrLf &
                              vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   TIPO_MOVCAIXA = " & strCaixa.sTIPO_MOVCAIXA & " AND " & vbCrLf &
                              vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_MEIO_PAGAMENTO = " & strCaixa.sCOD_MEIO_PAGAMENTO & ")" & vbCrLf &
                              " BEGIN " & vbCrLf

            ' Column list and VALUES list both hold twelve entries in the same order and must be
            ' changed together. The amount goes in unquoted; ToString follows the current culture,
            ' and Replace turns a decimal comma into a point, so 1234,56 becomes 1234.56.
            InsertMovimentacaoCaixa &= " INSERT INTO TB_CAIXA (" & vbCrLf &
                                      " COD_CAIXA, " & vbCrLf &
                                      " COD_CLIENTE, " & vbCrLf &
                                      " COD_LOJA, " & vbCrLf &
                                      " COD_MEIO_PAGAMENTO, " & vbCrLf &
                                      " DSC_MOVCAIXA, " & vbCrLf &
                                      " DTA_HRA_MOVCAIXA, " & vbCrLf &
                                      " DTA_HRA_VENDA, " & vbCrLf &
                                      " NRO_MOVCAIXA, " & vbCrLf &
                                      " TIPO_MOVCAIXA, " & vbCrLf &
                                      " VLR_MOVCAIXA," & vbCrLf &
                                      " COD_RELACIONADO, " & vbCrLf &
                                      " FLG_RELACIONADO)" & vbCrLf &
                                      " VALUES(" & vbCrLf &
                                        strCaixa.sCOD_CAIXA & ", " & vbCrLf &
                                        strCaixa.sCOD_CLIENTE & ", " & vbCrLf &
                                        strCaixa.sCOD_LOJA & ", " & vbCrLf &
                                        strCaixa.sCOD_MEIO_PAGAMENTO & ", " & vbCrLf &
                                        strCaixa.sDSC_MOVCAIXA & ", " & vbCrLf &
                                        strCaixa.sDTA_HRA_MOVCAIXA & ", " & vbCrLf &
                                        strCaixa.sDTA_HRA_VENDA & ", " & vbCrLf &
                                        strCaixa.sNRO_MOVCAIXA & ", " & vbCrLf &
                                        strCaixa.sTIPO_MOVCAIXA & ", " & vbCrLf &
                                        strCaixa.dVLR_MOVCAIXA.ToString.Replace(",", ".") & "," & vbCrLf &
                                        strCaixa.sCOD_RELACIONADO & "," & vbCrLf &
                                        strCaixa.sFLG_RELACIONADO & ")" & vbCrLf

            ' Duplicate branch: the description applies TrataAspas again to fields that are
            ' already quoted. A movement number 123 therefore appears in the text as '123' with
            ' its quotes, and a missing field appears as NULL. The occurrence date passes through
            ' CDate and DToS, so a value that cannot convert reaches the Catch below.
            ' COD_RELACIONADO receives the quoted movement number, and the user name is read from
            ' ProPublicas.sUser.
            InsertMovimentacaoCaixa &= " END" & vbCrLf &
                 " ELSE" & vbCrLf &
                 " BEGIN" & vbCrLf &
                 vbTab & " INSERT INTO TB_OCORRENCIA ( " & vbCrLf &
                 "                                DSC_OCORRENCIA," & vbCrLf &
                 "                                DTA_OCORRENCIA," & vbCrLf &
                 "                                COD_LOJA," & vbCrLf &
                 "                                COD_TIPO_OCORRENCIA," & vbCrLf &
                 "                                COD_RELACIONADO," & vbCrLf &
                 "                                DTA_ULT_ALTERACAO," & vbCrLf &
                 "                                COD_USUARIO) " & vbCrLf &
                 "                                   VALUES ( " & vbCrLf &
                 "                                'SANGRIA JA EFETUADA P" & "ARA " & "VENDA " & TrataAspas(strCaixa.sNRO_MOVCAIXA) & " DATA " & TrataAspas(strCaixa.sDTA_HRA_VENDA) & " LOJA " & TrataAspas(strCaixa.sCOD_LOJA) & " PAGTO " & TrataAspas(strCaixa.sCOD_MEIO_PAGAMENTO) & " TIPO " & TrataAspas(strCaixa.sTIPO_MOVCAIXA) & "'," & vbCrLf &
                 "                                '" & _oData.DToS(CDate(Publicas.drEmpresa("DTA_FATURAMENTO"))) & "'," & vbCrLf &
                 "                                " & strCaixa.sCOD_LOJA & "," & vbCrLf &
                 "                                'C1', " & vbCrLf &
                 "                                " & strCaixa.sNRO_MOVCAIXA & "," & vbCrLf &
                 "                                GETDATE()," & vbCrLf &
                 "                                '" & ProPublicas.sUser & "') " & vbCrLf &
                 " END" & vbCrLf

        Catch ex As Exception
            ' Discards the partly built text, so the caller gets either the whole batch or an
            ' empty string, never a fragment.
            InsertMovimentacaoCaixa = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the payment rows of one sale, keyed by NRO_PAGAMENTO, exact movement date-time and
    ''' store, together with the payment method's COD_WEB and a chart-of-accounts description.
    ''' </summary>
    Public Shared Function Pagamento(ByVal sNroVenda As String, ByVal sCodLoja As String, ByVal sDtVenda As String) As String

        ' The subquery takes TOP 1 with no ORDER BY, so each payment joins at most one
        ' TB_PLANO_CONTAS row per COD_WEB, and the query does not fix which one. DSC_PLANO_CONTAS
        ' is NULL when no account has that type.
        Pagamento = " SELECT " & vbCrLf &
                    " COD_LOJA, " & vbCrLf &
                    " NRO_PAGAMENTO, " & vbCrLf &
                    " DTA_HRA_MOVIMENTACAO, " & vbCrLf &
                    " COD_MEIO_PAGAMENTO, " & vbCrLf &
                    " COD_WEB, " & vbCrLf &
                    " VLR_PAGAMENTO, " & vbCrLf &
                    " DSC_PLANO_CONTAS " & vbCrLf &
                    " FROM TB_PAGAMENTOS P (NOLOCK)  " & vbCrLf &
                    " LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON " & vbCrLf &
                    " MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_PLANO_CONTAS PC (NOLOCK) ON " & vbCrLf &
                    " PC.COD_TIPO_PLANO_CONTAS = MP.COD_WEB AND  " & vbCrLf &
                    " PC.COD_PLANO_CONTAS = (SELECT TOP 1 COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = MP.COD_WEB) " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " NRO_PAGAMENTO = '" & TrataAspas(sNroVenda) & "' AND " & vbCrLf &
                    " DTA_HRA_MOVIMENTACAO = '" & TrataAspas(sDtVenda) & "' AND " & vbCrLf &
                    " COD_LOJA = '" & TrataAspas(sCodLoja) & "' " & vbCrLf

    End Function

    ''' <summary>
    ''' Returns the item rows of one sale with FLG_MOVIMENTACAO 'V', using the same number, store
    ''' and exact date-time text that Pagamento takes.
    ''' </summary>
    Public Shared Function Produto(ByVal sNroVenda As String, ByVal sCodLoja As String, ByVal sDtVenda As String) As String

        ' Every quantity and value column is wrapped in ISNULL, so callers read numbers without
        ' null checks. FLG_CONTROLE defaults to 'N', which fails the 'S' test in the third query
        ' of Entregas.
        Produto = " SELECT " & vbCrLf &
                  " NRO_MOVIMENTACAO, " & vbCrLf &
                  " DTA_MOVIMENTACAO, " & vbCrLf &
                  " COD_PRODUTO, " & vbCrLf &
                  " DSC_PRODUTO, " & vbCrLf &
                  " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf &
                  " ISNULL(QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                  " ISNULL(QTD_ESTOQUE,0) AS QTD_ESTOQUE, " & vbCrLf &
                  " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf &
                  " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf &
                  " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf &
                  " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf &
                  " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf &
                  " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbCrLf &
                  " ISNULL(VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbCrLf &
                  " IDE_SEQFIS, " & vbCrLf &
                  " ISNULL(FLG_CONTROLE,'N') AS FLG_CONTROLE " & vbCrLf &
                  " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                  " NRO_MOVIMENTACAO = '" & TrataAspas(sNroVenda) & "' AND " & vbCrLf &
                  " DTA_MOVIMENTACAO = '" & TrataAspas(sDtVenda) & "' AND " & vbCrLf &
                  " COD_LOJA = '" & TrataAspas(sCodLoja) & "' " & vbCrLf

    End Function

    ''' <summary>
    ''' Returns an UPDATE that adds amounts to the running totals of the TB_DADOS_CAIXA rows for one
    ''' store and system user. The amounts are deltas added to stored values, so executing the same
    ''' statement twice applies them twice.
    ''' </summary>
    Public Shared Function UpdateVlrCaixa(ByVal strVlrCaixa As TB_DADOS_CAIXA, ByVal sTipo As String) As String

        Try

            ' As in InsertMovimentacaoCaixa, the key fields of the argument are replaced by their
            ' SQL literal forms. A NULL key gives = NULL in the WHERE, which matches no row under
            ' default ANSI_NULLS.
            If IsNothing(strVlrCaixa.sCOD_LOJA) OrElse strVlrCaixa.sCOD_LOJA = String.Empty Then
                strVlrCaixa.sCOD_LOJA = "NULL"
            Else
                strVlrCaixa.sCOD_LOJA = "'" & TrataAspas(strVlrCaixa.sCOD_LOJA) & "'"
            End If

            If IsNothing(strVlrCaixa.sCOD_USUARIO_SISTEMA) OrElse strVlrCaixa.sCOD_USUARIO_SISTEMA = String.Empty Then
                strVlrCaixa.sCOD_USUARIO_SISTEMA = "NULL"
            Else
                strVlrCaixa.sCOD_USUARIO_SISTEMA = "'" & TrataAspas(strVlrCaixa.sCOD_USUARIO_SISTEMA) & "'"
            End If

            ' The trailing comma needs one of the Select Case branches below to append the
            ' remaining assignments, so sTipo must be "E" or "S".
            UpdateVlrCaixa = " UPDATE TB_DADOS_CAIXA SET" & vbCrLf & " DTA_ULT_ALTERACAO=GETDATE(), " & vbCrLf

            Select Case sTipo
                ' "E" adds each entry amount to its column and raises VLR_SALDO by dVLR_SALDO: a
                ' stored balance of 100 with dVLR_SALDO 30 becomes 130.
                Case "E"
                    UpdateVlrCaixa &= " VLR_DINHEIRO_ENTRADA= VLR_DINHEIRO_ENTRADA +" & strVlrCaixa.dVLR_DINHEIRO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_CHEQUE_ENTRADA=VLR_CHEQUE_ENTRADA + " & strVlrCaixa.dVLR_CHEQUE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_CARTAO_ENTRADA=VLR_CARTAO_ENTRADA + " & strVlrCaixa.dVLR_CARTAO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_CARTAOON_ENTRADA=VLR_CARTAOON_ENTRADA +" & strVlrCaixa.dVLR_CARTAOON_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_CONVENIO_ENTRADA=VLR_CONVENIO_ENTRADA +" & strVlrCaixa.dVLR_CONVENIO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_CLIENTE_ENTRADA=VLR_CLIENTE_ENTRADA +" & strVlrCaixa.dVLR_CLIENTE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_CORRENTE_ENTRADA= VLR_CORRENTE_ENTRADA + " & strVlrCaixa.dVLR_CORRENTE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_OUTROS_ENTRADA=VLR_OUTROS_ENTRADA +" & strVlrCaixa.dVLR_OUTROS_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                 " VLR_SALDO= VLR_SALDO +" & strVlrCaixa.dVLR_SALDO.ToString.Replace(",", ".") & vbCrLf

                ' "S" still adds to the exit columns, so they only grow, but it subtracts
                ' dVLR_SALDO from VLR_SALDO: 100 with 30 becomes 70. Neither branch's last
                ' assignment ends in a comma, so WHERE can follow directly.
                Case "S"
                    UpdateVlrCaixa &= " VLR_DINHEIRO_SAIDA= VLR_DINHEIRO_SAIDA +" & strVlrCaixa.dVLR_DINHEIRO_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_CHEQUE_SAIDA=VLR_CHEQUE_SAIDA + " & strVlrCaixa.dVLR_CHEQUE_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_CARTAO_SAIDA=VLR_CARTAO_SAIDA + " & strVlrCaixa.dVLR_CARTAO_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_CARTAOON_SAIDA=VLR_CARTAOON_SAIDA +" & strVlrCaixa.dVLR_CARTAOON_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_CONVENIO_SAIDA=VLR_CONVENIO_SAIDA +" & strVlrCaixa.dVLR_CONVENIO_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_CLIENTE_SAIDA=VLR_CLIENTE_SAIDA +" & strVlrCaixa.dVLR_CLIENTE_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_CORRENTE_SAIDA= VLR_CORRENTE_SAIDA + " & strVlrCaixa.dVLR_CORRENTE_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_OUTROS_SAIDA=VLR_OUTROS_SAIDA +" & strVlrCaixa.dVLR_OUTROS_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                        " VLR_SALDO= VLR_SALDO -" & strVlrCaixa.dVLR_SALDO.ToString.Replace(",", ".") & vbCrLf


            End Select


                ' Updates every row holding this store and user pair; the statement adds no other
                ' key.
                UpdateVlrCaixa &= " WHERE " & vbCrLf &
                                  " COD_LOJA=" & strVlrCaixa.sCOD_LOJA & " AND " & vbCrLf &
                                  " COD_USUARIO_SISTEMA= " & strVlrCaixa.sCOD_USUARIO_SISTEMA & vbCrLf

        Catch ex As Exception

            ' Unlike InsertMovimentacaoCaixa, build errors propagate. The message is kept after a
            ' fixed prefix, but the caught exception is not attached as the inner exception.
            Throw New Exception("Erro UpdateVlrCaixa" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns an UPDATE of DTA_ENTREGA keyed by store, budget number and budget date, the same
    ''' keys Entregas uses to join TB_ENTREGAS. With no As clause the function is typed Object, so
    ''' callers receive the string as Object.
    ''' </summary>
    Public Shared Function UpdateEntrega(ByVal sNroOrc As String, ByVal sDtOrc As String, ByVal sCodLoja As String, ByVal sDtEntrega As String)

        ' Unlike AtualizaEntrega, an empty sDtEntrega is not turned into NULL; it is sent as ''.
        UpdateEntrega = " UPDATE TB_ENTREGAS SET " & vbCrLf &
                        " DTA_ENTREGA = '" & TrataAspas(sDtEntrega) & "' " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " COD_LOJA = '" & TrataAspas(sCodLoja) & "' AND " & vbCrLf &
                        " NRO_ORCAMENTO = '" & TrataAspas(sNroOrc) & "' AND " & vbCrLf &
                        " DTA_ORCAMENTO = '" & TrataAspas(sDtOrc) & "' "

    End Function

    ''' <summary>
    ''' Every quoted value here goes through this helper. Doubling each apostrophe keeps the value
    ''' inside its SQL string literal, so L'ABC becomes L''ABC.
    ''' </summary>
    Private Shared Function TrataAspas(ByVal sValor As String) As String

        ' Nothing is returned unchanged because calling Replace on it would throw; when
        ' concatenated between quotes it reads as empty, producing ''.
        If IsNothing(sValor) Then
            Return sValor
        End If
        ' Each apostrophe is doubled on its own, so two in a row become four.
        Return sValor.Replace("'", "''")

    End Function

    ''' <summary>
    ''' An active user marked as deliverer (FLG_ENTREGADOR 'S'). Parameter: @CODENTREGADOR.
    ''' </summary>
    Public Shared Function Entregador() As String

        ' The caller must add @CODENTREGADOR to the command before executing. The query returns
        ' code and name, and a NULL ST_REG counts as active.
        Entregador = " SELECT COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA " & vbCrLf &
                     " FROM TB_USUARIO_SISTEMA (NOLOCK) " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " COD_USUARIO_SISTEMA = @CODENTREGADOR AND " & vbCrLf &
                     " FLG_ENTREGADOR = 'S' AND " & vbCrLf &
                     " ISNULL(ST_REG, 'A') = 'A' " & vbCrLf

    End Function

End Class
