' Builds SQL text for terminals, fiscal documents, PBM, TEF, sales, items and payments by pasting
' caller values between literal quotes, and hands the text back without running it. Callers run
' the returned query on their own connection. Most builders return an empty string on failure;
' SelectNFe, SelectPBM and SelectTEF rethrow with their own name in the message;
' Geral_DadosTerminal returns whatever it had built. The two Autoriza methods show the login form
' modally, passing it the store code from ProPublicas and the connection of the given command.
' They then read the flags the form set, and may write an occurrence on that same connection.
Imports Almevik

''' <summary>
''' Every member is Shared, so the class keeps no state between calls and is used as
''' ClassAdm.Member.
''' </summary>
Public Class ClassAdm
    ''' <summary>
    ''' Produces an UPDATE, not an INSERT: it changes model, series and port only on the row for
    ''' this terminal and store whose COD_IMPRESSORA_FISCAL is '0', so running it changes nothing
    ''' when no such row exists.
    ''' </summary>
    Public Shared Function InsertTerminal(ByVal sLoja As String, ByVal sTerminal As String, ByVal sModelo As String,
                                          ByVal sSerie As String, ByVal sPorta As String) As String
        Try
            Return " UPDATE TB_TERMINAL SET " & vbCrLf &
                    "     NRO_MODELO ='" & sModelo & "'," & vbCrLf &
                    "     NRO_SERIE  ='" & sSerie & "'," & vbCrLf &
                    "     IDE_PORTA ='" & sPorta & "'" & vbCrLf &
                 "  WHERE COD_IMPRESSORA_FISCAL='0'" & vbCrLf &
                    "     AND COD_TERMINAL='" & sTerminal & "'" & vbCrLf &
                    "     AND COD_LOJA='" & sLoja & "'" & vbCrLf
        Catch ex As Exception
            ' Callers receive an empty string instead of an exception and should check for it
            ' before executing.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists active NFe entries. sCodigo goes inside IN (...) unchanged, so it must already be a
    ''' comma list in SQL form: "1,2" yields "AND COD_NFE IN (1,2)".
    ''' </summary>
    Public Shared Function SelectNFe(ByVal sCodigo As String) As String

        Try
            ' Assigning to the function name sets the return value, which the following steps
            ' extend.
            SelectNFe = " SELECT " & vbCrLf &
                        " COD_NFE, " & vbCrLf &
                        " DSC_NFE " & vbCrLf &
                        " FROM TB_NFE_CAD " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " STATUS_NFE = 'A' " & vbCrLf

            ' VB string comparison treats Nothing as equal to String.Empty, so a Nothing code also
            ' skips the IN filter and returns all active rows.
            If sCodigo <> String.Empty Then
                SelectNFe = SelectNFe & " AND COD_NFE IN (" & sCodigo & ") "
            End If

            SelectNFe = SelectNFe & " ORDER BY DSC_NFE "

        Catch ex As Exception
            ' The caller gets a new exception whose message is "Erro SelectNFe", a line break,
            ' then the original message.
            Throw New Exception("Erro SelectNFe" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Finds a note by number and store, reading model and series from TB_NFE. The TB_NFE
    ''' conditions sit in the WHERE clause, so notes without a matching TB_NFE row are left out of
    ''' the result.
    ''' </summary>
    Public Shared Function SelectNfeC(ByVal sNota As String, ByVal sData As String, ByVal sLoja As String,
                                      ByVal sNroModelo As String, ByVal sNroSerie As String) As String
        Try
            ' Model and series are compared after CONVERT(INT, ...), so "065" matches "65"; both
            ' arguments must be numeric text or the server raises a conversion error when the
            ' query runs. The model line ends without a line break, and the leading spaces of the
            ' next clause keep the tokens apart. The date filter appends " 00:00:00" and "
            ' 23:59:59" to sData to span one whole day, so sData must be a date-only string the
            ' server can parse.
            Return "SELECT DISTINCT   N.COD_LOJA," & vbCrLf &
                        "  N.COD_RELACIONA," & vbCrLf &
                        "  N.FLAG_RELACIONA," & vbCrLf &
                        "  N.FLAG_SITUACAO," & vbCrLf &
                        "  N.IDE_NOTA," & vbCrLf &
                        "  N.NRO_SERIE," & vbCrLf &
                        "  N.NRO_NOTA," & vbCrLf &
                        "  N.NRO_CNPJ," & vbCrLf &
                        "  ISNULL(CONVERT(DECIMAL(18, 2),N.VLR_LIQUIDO),0) AS VLR_LIQUIDO, " & vbCrLf &
                        "  N.DTA_HRA_NOTA," & vbCrLf &
                        "  CONVERT(VARCHAR,N.DTA_HRA_NOTA, 103) AS DATA, " & vbCrLf &
                        "  CONVERT(CHAR(8),N.DTA_HRA_NOTA, 114) AS HORAS " & vbCrLf &
                        "FROM TB_NOTA N" & vbCrLf &
                        "  LEFT OUTER JOIN TB_NFE" & vbCrLf &
                        "     ON TB_NFE.COD_LOJA = N.COD_LOJA " & vbCrLf &
                        "     AND TB_NFE.NRO_NFE = N.NRO_NOTA" & vbCrLf &
                        "  WHERE NRO_NOTA = '" + sNota + "'" & vbCrLf &
                        "     AND N.COD_LOJA = '" + sLoja + "'" & vbCrLf &
                        "     AND CONVERT(INT,TB_NFE.NRO_MODELO) =CONVERT(INT,'" + sNroModelo + "')" +
                        If(sNroSerie <> String.Empty, "     AND CONVERT(INT,TB_NFE.NRO_SERIE) = CONVERT(INT,'" + sNroSerie + "')" & vbCrLf, "") +
                        If(sData <> String.Empty, "     AND N.DTA_HRA_NOTA >= '" & sData & " 00:00:00'" & vbCrLf &
                        "     AND N.DTA_HRA_NOTA <= '" & sData & " 23:59:59'" & vbCrLf, "")

        Catch ex As Exception
            ' An empty string tells the caller no query was built.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The printer join matches on the printer code only, unlike DadosTerminal, which also matches
    ''' the store. DSC_AUXILIAR is NULL for a terminal with no printer.
    ''' </summary>
    Public Shared Function SelectTerminal(ByVal sTerminal As String, ByVal sLoja As String) As String
        Try
            Return "   SELECT" & vbCrLf &
                    "  T.COD_TERMINAL, T.DSC_TERMINAL, " & vbCrLf &
                    "  T.NRO_MODELO, T.NRO_SERIE," & vbCrLf &
                    "  T.IDE_PORTA, I.DSC_AUXILIAR  " & vbCrLf &
                    "FROM TB_TERMINAL T" & vbCrLf &
                    "  LEFT OUTER JOIN TB_IMPRESSORAS_FISCAL I" & vbCrLf &
                    "     ON I.COD_IMPRESSORAS_FISCAL=T.COD_IMPRESSORA_FISCAL" & vbCrLf &
                    "  WHERE T.COD_TERMINAL ='" & sTerminal & "'" & vbCrLf &
                    "     AND T.COD_LOJA='" & sLoja & "'"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Here the model is compared as text, unlike SelectNfeC, so '65' and '065' do not match.
    ''' </summary>
    Public Shared Function SelectTerminalByModelo(ByVal sCodLoja As String, sNroModelo As String) As String
        Dim sSQL As String = ""
        Try
            ' The store condition has no line break after it, and the leading spaces of the next
            ' clause keep it separate.
            sSQL = " select " & vbCrLf &
                   "       t.cod_terminal, " & vbCrLf &
                   "       t.dsc_terminal, " & vbCrLf &
                   "       t.nro_modelo, " & vbCrLf &
                   "       t.nro_serie, " & vbCrLf &
                   "       t.flg_tipo_terminal " & vbCrLf &
                   "    from  " & vbCrLf &
                   "       tb_terminal t " & vbCrLf &
                   "    where " & vbCrLf &
                   "       t.cod_loja = '" & sCodLoja & "'" &
                   "        and t.nro_modelo = '" & sNroModelo & "' " & vbCrLf & " " & vbCrLf

            Return sSQL

        Catch ex As Exception
            ' Returns an empty string on failure, the same convention as the other builders.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Locates the sale whose budget carries a given PBM authorization, together with its CFe data.
    ''' </summary>
    Public Shared Function SelectAutorizacaoPbm(ByVal sLoja As String, ByVal sAutorizacao As String) As String

        Try
            ' Dots are removed from the stored NRO_AUTORIZACAO before comparing, so the caller
            ' passes the value without dots: stored "12.34" matches "1234". Only sAutorizacao has
            ' its quotes doubled. A Nothing value throws on Replace and ends in the empty-string
            ' return. TOP 1 has no ORDER BY, so when several sales match, the query does not fix
            ' which one is returned. The WHERE condition on O drops sales with no budget.
            Return " SELECT TOP 1 V.COD_TERMINAL, " & vbCrLf &
                    "  V.COO,  V.CCF, " & vbCrLf &
                    "  F.NRO_CONTROLE, " & vbCrLf &
                    "  F.KEY_ACESSO," & vbCrLf &
                    "  F.NRO_PROTOCOLO," & vbCrLf &
                    "  F.NRO_MODELO," & vbCrLf &
                    "  F.NRO_SERIE," & vbCrLf &
                    "  F.NRO_CNPJ," & vbCrLf &
                    "  O.STS_ORCAMENTO, " & vbCrLf &
                    "  O.NRO_ORCAMENTO, " & vbCrLf &
                    "  O.COD_ATENDENTE, " & vbCrLf &
                    "  O.DTA_ORCAMENTO, " & vbCrLf &
                    "  ISNULL(V.VLR_VENDA,0) AS VLR_VENDA,   " & vbCrLf &
                    "  V.NRO_VENDA, " & vbCrLf &
                    "  V.COD_CAIXA, " & vbCrLf &
                    "  O.COD_TIPO_DESCONTO, " & vbCrLf &
                    "  O.DSC_OBSERVACAO, " & vbCrLf &
                    "  O.COD_ENTREGADOR, " & vbCrLf &
                    "  ISNULL(O.VLR_TROCA,0) AS VLR_TROCA, " & vbCrLf &
                    "  ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO, " & vbCrLf &
                    "  V.IDE_NOTA, V.COD_LOJA,  " & vbCrLf &
                    "  O.COD_PBM, O.NRO_AUTORIZACAO, " & vbCrLf &
                    "  O.DTA_ULT_ALTERACAO, V.DTA_HRA_VENDA " & vbCrLf &
                    "     FROM TB_VENDAS V  " & vbCrLf &
                    "  LEFT OUTER JOIN TB_ORCAMENTOS O  " & vbCrLf &
                    "     ON O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND  " & vbCrLf &
                    "     O.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND " & vbCrLf &
                    "     O.COD_LOJA = V.COD_LOJA " & vbCrLf &
                    "  LEFT OUTER JOIN TB_CFEC F" & vbCrLf &
                    "     ON F.COD_LOJA = V.COD_LOJA  " & vbCrLf &
                    "     AND F.NRO_VENDA  = V.NRO_VENDA " & vbCrLf &
                    "     AND F.DTA_HRA_VENDA   = V.DTA_HRA_VENDA " & vbCrLf &
                    "  WHERE V.COD_LOJA='" & sLoja & "'  " & vbCrLf &
                    "        AND REPLACE(O.NRO_AUTORIZACAO,'.','')  ='" & sAutorizacao.Replace("'", "''") & "' " & vbCrLf

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the reimbursed items of a sale. Movement items of type 'V' are joined to budget
    ''' items by sequence, store and product. Only rows with VLR_REEMBOLSO &gt; 0 and the given
    ''' budget number and date remain. Dates are compared as written, so they must match the stored
    ''' values in a format the server parses.
    ''' </summary>
    Public Shared Function SelectItensPbm(ByVal sNroVenda As String, ByVal sDtaVenda As String, ByVal sNroOrc As String,
                                          ByVal sDtaOrc As String, ByVal sNroAut As String, ByVal sLoja As String) As String
        Try
            Return " SELECT IM.IDE_SEQFIS, " & vbCrLf &
                    "  IM.COD_PRODUTO, " & vbCrLf &
                    "  B.DSC_PRODUTO, " & vbCrLf &
                    "  B.COD_UNIDADE, " & vbCrLf &
                    "  ISNULL(IM.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf &
                    "  ISNULL(IM.VLR_ITEM,0) AS VLR_ITEM," & vbCrLf &
                    "  ISNULL(IM.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf &
                    "  ISNULL(I.VLR_REEMBOLSO,0) AS VLR_REEMBOLSO" & vbCrLf &
                    "FROM TB_ITENS_MOVIMENTACAO IM" & vbCrLf &
                    "  LEFT OUTER JOIN TB_ITENS_ORCAMENTO  I" & vbCrLf &
                    "     ON I.IDE_SEQFIS = IM.IDE_SEQFIS " & vbCrLf &
                    "     AND I.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                    "     AND I.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf &
                    "  LEFT OUTER JOIN TB_PRODUTO_BASICO B" & vbCrLf &
                    "     ON B.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf &
                    "  WHERE IM.NRO_MOVIMENTACAO ='" & sNroVenda & "'" & vbCrLf &
                    "     AND IM.DTA_MOVIMENTACAO='" & sDtaVenda & "'" & vbCrLf &
                    "     AND IM.FLG_MOVIMENTACAO ='V'" & vbCrLf &
                    "     AND I.VLR_REEMBOLSO>0" & vbCrLf &
                    "     AND I.NRO_ORCAMENTO='" & sNroOrc & "'" & vbCrLf &
                    "     AND I.DTA_ORCAMENTO='" & sDtaOrc & "'" & vbCrLf &
                    "     AND I.COD_LOJA='" & sLoja & "'" & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as SelectNFe for active PBMs, but sorted by code instead of description;
    ''' sCodPbm is likewise pasted raw into IN (...).
    ''' </summary>
    Public Shared Function SelectPBM(ByVal sCodPbm As String) As String

        Try
            SelectPBM = " SELECT " & vbCrLf &
                        " COD_PBM, " & vbCrLf &
                        " DSC_PBM " & vbCrLf &
                        " FROM TB_PBM " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " STATUS_PBM = 'A' " & vbCrLf

            If sCodPbm <> String.Empty Then
                SelectPBM = SelectPBM & " AND COD_PBM IN (" & sCodPbm & ") "
            End If

            SelectPBM = SelectPBM & " ORDER BY COD_PBM "

        Catch ex As Exception
            ' Wraps the failure as "Erro SelectPBM" plus the original message.
            Throw New Exception("Erro SelectPBM" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Sorting by DTA_HRA_VENDA descending and taking TOP 1 yields the most recent sale number of
    ''' the terminal; no row comes back when the terminal has no sales.
    ''' </summary>
    Public Shared Function PuxaUltimaVenda(ByVal sCodLoja As String, ByVal sTerminal As String) As String
        Try
            Return "SELECT TOP 1 NRO_VENDA  FROM TB_VENDAS" & vbCrLf &
                    "  WHERE COD_TERMINAL ='" & sTerminal & "' " & vbCrLf &
                    "     AND COD_LOJA='" & sCodLoja & "'" & vbCrLf &
                    "  ORDER BY DTA_HRA_VENDA DESC" & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    'FUNÇÃO PARA PEGAR A PORTA DA IMPRESSORA
    Public Shared Function DadosTerminal(ByVal sTerminal As String, ByVal sLoja As String) As String
        ' Reads the terminal's port and the printer's DSC_AUXILIAR. The printer join matches both
        ' code and store, so a printer registered for another store is not picked up.
        Try
            Return " SELECT " & vbCrLf &
                   " COD_TERMINAL, " & vbCrLf &
                   " IDE_PORTA, " & vbCrLf &
                   " DSC_AUXILIAR " & vbCrLf &
                   " FROM TB_TERMINAL " & vbCrLf &
                   " LEFT OUTER JOIN TB_IMPRESSORAS_FISCAL ON " & vbCrLf &
                   " TB_IMPRESSORAS_FISCAL.COD_IMPRESSORAS_FISCAL = TB_TERMINAL.COD_IMPRESSORA_FISCAL AND " & vbCrLf &
                   " TB_IMPRESSORAS_FISCAL.COD_LOJA= TB_TERMINAL.COD_LOJA" & vbCrLf &
                   " WHERE " & vbCrLf &
                   " TB_TERMINAL.COD_TERMINAL ='" & sTerminal & "' AND " & vbCrLf &
                   " TB_TERMINAL.COD_LOJA='" & sLoja & "'"
        Catch : Return String.Empty : End Try
    End Function

    ''' <summary>
    ''' Lists CFe records of a store. Each optional argument adds an AND filter only when non-empty,
    ''' and Nothing counts as empty. Quotes are doubled in those arguments but not in sCodLoja.
    ''' </summary>
    Public Shared Function SelectCfec(ByVal sVenda As String, ByVal sControle As String, ByVal sChave As String,
                        ByVal sCnpjCpf As String, ByVal sCodLoja As String, ByVal sProtocolo As String,
                        ByVal sSerie As String) As String
        Try

            ' DATA and HORAS split DTA_HRA_VENDA using SQL Server styles 103 (dd/mm/yyyy) and 114
            ' (time, first 8 characters hh:mi:ss); the raw value is still returned for sorting.
            SelectCfec = " SELECT " & vbCrLf &
                        "      C.COD_LOJA," & vbCrLf &
                        "      CONVERT(VARCHAR,C.DTA_HRA_VENDA, 103) AS DATA, " & vbCrLf &
                        "      CONVERT(CHAR(8),C.DTA_HRA_VENDA, 114) AS HORAS," & vbCrLf &
                        "      C.DTA_HRA_VENDA," & vbCrLf &
                        "      C.NRO_VENDA," & vbCrLf &
                        "      C.NRO_SERIE," & vbCrLf &
                        "      C.NRO_MODELO," & vbCrLf &
                        "      C.NRO_CONTROLE," & vbCrLf &
                        "      C.KEY_ACESSO," & vbCrLf &
                        "      C.NRO_PROTOCOLO," & vbCrLf &
                        "      C.NRO_CNPJ," & vbCrLf &
                        "      ISNULL(CONVERT(DECIMAL(18, 2), C.VLR_DESC),0) AS VLR_DESC," & vbCrLf &
                        "      C.STS_CFEC" & vbCrLf &
                        "   FROM TB_CFEC C" & vbCrLf &
                        "   WHERE C.COD_LOJA='" & sCodLoja & "'"

            If sVenda <> String.Empty Then
                SelectCfec = SelectCfec & " AND NRO_VENDA = '" & sVenda.Replace("'", "''") & "'"
            End If

            If sControle <> String.Empty Then
                SelectCfec = SelectCfec & " AND NRO_CONTROLE = '" & sControle.Replace("'", "''") & "'"
            End If

            If sChave <> String.Empty Then
                ' The pattern is '%' followed by the value, so it matches keys ending in the given
                ' text: "1234" finds any KEY_ACESSO ending in 1234.
                SelectCfec = SelectCfec & " AND KEY_ACESSO like '%'+'" & sChave.Replace("'", "''") & "'"
            End If

            If sCnpjCpf <> String.Empty Then
                SelectCfec = SelectCfec & " AND NRO_CNPJ = '" & sCnpjCpf.Replace("'", "''") & "'"
            End If

            If sSerie <> String.Empty Then
                SelectCfec = SelectCfec & " AND NRO_SERIE = '" & sSerie.Replace("'", "''") & "'"
            End If

            If sProtocolo <> String.Empty Then
                SelectCfec = SelectCfec & " AND NRO_PROTOCOLO = '" & sProtocolo.Replace("'", "''") & "'"
            End If

            ' Newest sales first.
            SelectCfec = SelectCfec & " ORDER BY DTA_HRA_VENDA DESC"

        Catch : Return String.Empty : End Try
    End Function

    ''' <summary>
    ''' Payments are matched by store, exact DTA_HRA_MOVIMENTACAO text and NRO_PAGAMENTO equal to
    ''' the sale number. The query text starts with a tab after SELECT instead of a line break,
    ''' which the server treats as whitespace.
    ''' </summary>
    Public Shared Function SelectPagamento(ByVal sCodloja As String, ByVal sDtaVenda As String, ByVal sVenda As String) As String
        Try
            Return "  SELECT " & vbTab & "        IDE_SEQFIS," & vbCrLf &
                    "        COD_MEIO_PAGAMENTO," & vbCrLf &
                    "        COD_CLIENTE," & vbCrLf &
                    "        COD_CONSUMIDOR," & vbCrLf &
                    "        ISNULL(VLR_PAGAMENTO,0) AS VLR_PAGAMENTO," & vbCrLf &
                    "        ISNULL(QTD_PARCELAS,0) AS QTD_PARCELAS," & vbCrLf &
                    "        COD_USUARIO_SISTEMA," & vbCrLf &
                    "        STS_PAGAMENTO " & vbCrLf &
                    "        FROM TB_PAGAMENTOS" & vbCrLf &
                    "     WHERE COD_LOJA='" & sCodloja & "' AND" & vbCrLf &
                    "        DTA_HRA_MOVIMENTACAO='" & sDtaVenda & "' AND " & vbCrLf &
                    "        NRO_PAGAMENTO='" & sVenda & "'"
        Catch : Return String.Empty : End Try
    End Function

    ''' <summary>
    ''' Finds quoted or active sales (status Q or A) through their CFe record. The access key and
    ''' control number are always part of the filter: an empty value searches for an empty string. A
    ''' Nothing value throws on Replace and makes the method return an empty string. The other
    ''' arguments add filters only when non-empty.
    ''' </summary>
    Public Shared Function SelectVenda(ByVal sVenda As String, ByVal sControle As String, ByVal sChave As String,
                        ByVal sCnpjCpf As String, ByVal sCodLoja As String, ByVal sProtocolo As String,
                        ByVal sSerie As String) As String
        Try
            SelectVenda = " SELECT V.COD_CAIXA, V.STS_VENDA, V.NRO_VENDA,  V.DTA_HRA_VENDA  " & vbCrLf &
                         "  FROM TB_VENDAS V " & vbCrLf &
                         " LEFT OUTER JOIN TB_CFEC C" & vbCrLf &
                         "  ON C.NRO_VENDA = V.NRO_VENDA AND" & vbCrLf &
                         "  C.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND " & vbCrLf &
                         "  C.COD_LOJA = V.COD_LOJA " & vbCrLf &
                         " WHERE V.STS_VENDA IN('Q','A') " & vbCrLf &
                         "  AND V.COD_LOJA='" & sCodLoja & "'" & vbCrLf &
                         "  AND C.KEY_ACESSO = '" & sChave.Replace("'", "''") & "'" & vbCrLf &
                         "  AND C.NRO_CONTROLE = '" & sControle.Replace("'", "''") & "'"

            If sVenda <> String.Empty Then
                SelectVenda = SelectVenda & " AND V.NRO_VENDA = '" & sVenda.Replace("'", "''") & "'"
            End If

            If sCnpjCpf <> String.Empty Then
                SelectVenda = SelectVenda & " AND NRO_CNPJ = '" & sCnpjCpf.Replace("'", "''") & "'"
            End If

            If sSerie <> String.Empty Then
                SelectVenda = SelectVenda & " AND NRO_SERIE = '" & sSerie.Replace("'", "''") & "'"
            End If

            If sProtocolo <> String.Empty Then
                SelectVenda = SelectVenda & " AND NRO_PROTOCOLO = '" & sProtocolo.Replace("'", "''") & "'"
            End If

            SelectVenda = SelectVenda & " ORDER BY V.DTA_HRA_VENDA DESC"

        Catch : Return String.Empty : End Try
    End Function

    ''' <summary>
    ''' Items of one sale (FLG_MOVIMENTACAO 'V'), with lot dates taken from the sale's budget. The
    ''' budget-item join matches on budget number, date and store only, not on product, so each sale
    ''' item pairs with every item row of that budget.
    ''' </summary>
    Public Shared Function SelectItensVenda(ByVal sNroVenda As String, ByVal sDtaVenda As String, ByVal sCodLoja As String) As String
        Try
            Return " SELECT " & vbCrLf &
                    "  I.IDE_SEQFIS," & vbCrLf &
                    "  I.FLG_KIT, " & vbCrLf &
                    "  I.COD_PRODUTO, " & vbCrLf &
                    "  ISNULL(I.QTD_PEDIDO,0) as QTD_PEDIDO, " & vbCrLf &
                    "  I.FLG_OPERACAO," & vbCrLf &
                    "  I.NRO_LOTE, " & vbCrLf &
                    "  IORC.DTA_FABRICACAO, " & vbCrLf &
                    "  IORC.DTA_VENCIMENTO " & vbCrLf &
                    "  FROM TB_ITENS_MOVIMENTACAO I" & vbCrLf &
                    "  LEFT OUTER JOIN TB_VENDAS V" & vbCrLf &
                    "     ON V.NRO_VENDA  = I.NRO_MOVIMENTACAO " & vbCrLf &
                    "     AND V.DTA_HRA_VENDA =  I.DTA_MOVIMENTACAO " & vbCrLf &
                    "     AND V.COD_LOJA = I.COD_LOJA " & vbCrLf &
                    "  LEFT OUTER JOIN TB_ITENS_ORCAMENTO IORC" & vbCrLf &
                    "     ON IORC.NRO_ORCAMENTO  = V.NRO_ORCAMENTO  " & vbCrLf &
                    "     AND IORC.DTA_ORCAMENTO =  V.DTA_ORCAMENTO " & vbCrLf &
                    "     AND IORC.COD_LOJA = V.COD_LOJA " & vbCrLf &
                    "  WHERE I.NRO_MOVIMENTACAO='" & sNroVenda & "'" & vbCrLf &
                    "     AND I.DTA_MOVIMENTACAO='" & sDtaVenda & "'" & vbCrLf &
                    "     AND I.COD_LOJA='" & sCodLoja & "'" & vbCrLf &
                    "     AND I.FLG_MOVIMENTACAO='V'" & vbCrLf &
                    "  ORDER BY DTA_MOVIMENTACAO " & vbCrLf
        Catch : Return String.Empty : End Try
    End Function

    ''' <summary>
    ''' Same pattern as SelectNFe for active TEF entries, sorted by description.
    ''' </summary>
    Public Shared Function SelectTEF(ByVal sCodigo As String) As String

        Try
            SelectTEF = " SELECT " & vbCrLf &
                        " COD_TEF, " & vbCrLf &
                        " DSC_TEF " & vbCrLf &
                        " FROM " & vbCrLf &
                        "TB_TEF " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " STATUS_TEF = 'A' " & vbCrLf

            If sCodigo <> String.Empty Then
                SelectTEF = SelectTEF & " AND COD_TEF IN (" & sCodigo & ") "
            End If

            SelectTEF = SelectTEF & " ORDER BY DSC_TEF "

        Catch ex As Exception
            ' Wraps the failure as "Erro SelectTEF" plus the original message.
            Throw New Exception("Erro SelectTEF" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Shows the login form and returns the form's master flag when access was granted with a user
    ''' name typed. It returns False when _bF9 is set, access is denied or the name is blank. The
    ''' form is owned by wTela when one is given.
    ''' </summary>
    Public Shared Function AutorizaMaster(ByVal wTela As IWin32Window,
                                          ByVal iMod As Integer,
                                          ByVal sDescricao As String,
                                          ByVal oComando As Conexao.GenericCommand) As Boolean

        Dim Autorizado As Boolean

        Dim Form As Conexao.FormLogSql
        Form = Nothing

        ' CType of an empty string to Char() gives an empty array, so each of these starts as an
        ' empty string; sHostName stays empty and is passed that way to Registra_Ocor.
        Dim sUsuario As New String(CType(String.Empty, Char()))
        Dim sHostName As New String(CType(String.Empty, Char()))
        Dim sSituacao As New String(CType(String.Empty, Char()))

        Dim Lista As Boolean

        Autorizado = False

        Try
            Lista = False

            ' All settings must be assigned before ShowDialog, because the form uses them while it
            ' is open and the results are read only after it closes.
            Form = New Conexao.FormLogSql()
            Form._sCodLoja = ProPublicas.sCodLoja
            Form._iModulo = iMod
            Form._bCaixa = False
            Form._oConexao = oComando.Connection

            If wTela IsNot Nothing Then
                Form.ShowDialog(wTela)
            Else
                Form.ShowDialog()
            End If

            ' When _bF9 is set, no flag is examined and the method returns False without any
            ' message.
            If Form._bF9 = False Then
                If Form._bAcesso = True Then
                    If Form.UsuarioTextBox.Text <> String.Empty Then
                        Dim Dta As New Auxiliares.Data
                        ' The result comes only from _bMaster. The occurrence below is written
                        ' whenever access was granted, whether or not the master flag is set.
                        Autorizado = Form._bMaster

                        sUsuario = Form.UsuarioTextBox.Text
                        sSituacao = "K"

                        ' Only module 323 records an occurrence; every other module sets Lista to
                        ' True so no warning appears.
                        Select Case iMod
                            Case 323
                                Lista = Conexao.Util.Registra_Ocor("Usuário " & sUsuario & ", Autorizou " & sDescricao.Trim() & ".",
                                                                   Dta.DToST(Conexao.Util.PegaData(), False),
                                                              ProPublicas.sCodLoja, sSituacao, sHostName, sUsuario,
                                                              oComando.Connection)
                            Case Else
                                Lista = True
                        End Select

                        If Lista = False Then
                            MessageBox.Show("Não Foi Possível Gravar Ocorrência .", "Atenção",
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If

                    End If
                Else
                    If Form._bAcesso = False Then
                        ' The denial message appears only when a user name was typed, so closing
                        ' the form with a blank name returns False silently.
                        If Trim(Form.UsuarioTextBox.Text) <> String.Empty Then
                            MessageBox.Show("Usuário Não Autorizado", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            ' Rethrows with the method name prefixed; execution then leaves the method before the
            ' Dispose below.
            Throw New Exception("AutorizaMaster - " & vbCrLf & ex.Message)
        End Try

        If Not Form Is Nothing Then
            Form.Dispose()
        End If

        Return Autorizado

    End Function

    ''' <summary>
    ''' Like AutorizaMaster, but grants access on _bTotal first and falls back to _bMaster only when
    ''' bAceitaMaster is True. Writing the occurrence is optional and happens only for an authorized
    ''' user.
    ''' </summary>
    Public Shared Function AutorizaAcessoTotal(ByVal wTela As IWin32Window,
                                               ByVal iMod As Integer,
                                               ByVal sDescricao As String,
                                               ByVal bAceitaMaster As Boolean,
                                               ByVal bGravarOcorrencia As Boolean,
                                               ByVal oComando As Conexao.GenericCommand) As Boolean
        Dim Autorizado As Boolean

        Dim Form As Conexao.FormLogSql
        Form = Nothing

        Dim Dta As Auxiliares.Data

        Dim sUsuario As New String(CType(String.Empty, Char()))
        Dim sHostName As New String(CType(String.Empty, Char()))
        Dim sSituacao As New String(CType(String.Empty, Char()))

        Autorizado = False

        Try
            Form = New Conexao.FormLogSql()
            Form._sCodLoja = ProPublicas.sCodLoja
            Form._iModulo = iMod
            Form._bCaixa = False
            Form._oConexao = oComando.Connection

            ' ShowDialog is called with wTela directly, without the Nothing check made in
            ' AutorizaMaster.
            Form.ShowDialog(wTela)

            If Form._bF9 = False Then
                If Form.UsuarioTextBox.Text <> String.Empty Then

                    If Form._bAcesso = True Then
                        Dta = New Auxiliares.Data()

                        ' Example: _bTotal False, _bMaster True and bAceitaMaster False leaves
                        ' Autorizado False; with bAceitaMaster True the same flags authorize.
                        Autorizado = Form._bTotal
                        If Autorizado = False Then
                            If bAceitaMaster = True Then
                                Autorizado = Form._bMaster
                            End If
                        End If

                        If Autorizado = True Then
                            sUsuario = Form.UsuarioTextBox.Text
                            sSituacao = "K"

                            If bGravarOcorrencia = True Then
                                If Conexao.Util.Registra_Ocor("Usuário " & sUsuario & ", Autorizou " & sDescricao.Trim() & ".",
                                                              Dta.DToST(Conexao.Util.PegaData(), False),
                                                              ProPublicas.sCodLoja, sSituacao, sHostName, sUsuario,
                                                              oComando.Connection) = False Then
                                    MessageBox.Show("Não Foi Possível Gravar Ocorrência .", "Atenção",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If
                        End If
                    End If

                    ' Unlike AutorizaMaster, the denial message also appears when access was
                    ' granted but neither accepted flag is set, as long as a user name was typed.
                    If Autorizado = False Then
                        MessageBox.Show("Usuário Não Autorizado", "Atenção",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If
            End If

        Catch ex As Exception
            Throw New Exception("AutorizaAcessoTotal - " & vbCrLf & ex.Message)
        Finally
            Dta = Nothing
            If Not Form Is Nothing Then
                Form.Dispose()
                Form = Nothing
                Application.DoEvents()
            End If
        End Try

        Return Autorizado
    End Function

    ''' <summary>
    ''' Returns every column of the store's terminals plus printer descriptions; an empty or Nothing
    ''' sTerminal leaves out the terminal filter, giving all terminals of the store.
    ''' </summary>
    Public Shared Function Geral_DadosTerminal(ByVal sTerminal As String, ByVal sLoja As String) As String
        Dim sSQL As String = String.Empty
        Try

            sSQL = "select " & vbCrLf &
                    "impf.*, " & vbCrLf &
                    "tbd.dsc_impressoras_fiscal, " & vbCrLf &
                    "tbd.dsc_complemento, " & vbCrLf &
                    "tbd.dsc_auxiliar " & vbCrLf &
                    "from " & vbCrLf &
                    "tb_terminal impf " & vbCrLf &
                    "left outer join " & vbCrLf &
                    "tb_impressoras_fiscal tbd on " & vbCrLf &
                    " tbd.cod_impressoras_fiscal = impf.cod_impressora_fiscal and " & vbCrLf &
                    " tbd.cod_loja = impf.cod_loja" & vbCrLf &
                    "where " & vbCrLf &
                    "impf.cod_loja= '" & sLoja & "'"

            If Not String.IsNullOrEmpty(sTerminal) Then
                sSQL = sSQL & " and impf.cod_terminal = '" & sTerminal & "'" & vbCrLf
            End If

        Catch ex As Exception

        End Try

        ' The empty Catch means the caller receives whatever had been built, which may be a
        ' partial query or an empty string.
        Return sSQL
    End Function

    ''' <summary>
    ''' Lists a store's terminals for a selection list, with "code - description" in Descricao,
    ''' narrowed by document type and optionally by one terminal code.
    ''' </summary>
    Public Shared Function Terminal(sCodTerminal As String, ByVal sLoja As String, ByVal sTipo As String,
                                     ByVal sTerminal As String) As String
        Try

            Terminal = " SELECT " & vbCrLf +
              " T.COD_TERMINAL + ' - ' + T.DSC_TERMINAL as Descricao, " & vbCrLf +
              " T.COD_TERMINAL, " & vbCrLf +
              " T.DSC_TERMINAL " & vbCrLf +
              " FROM TB_TERMINAL T" & vbCrLf +
              " WHERE " & vbCrLf +
              " T.COD_LOJA='" & sLoja & "'  " & vbCrLf

            ' sTipo is uppercased and stripped of spaces before comparing with the uppercased enum
            ' names, so "nf ce" becomes "NFCE" and takes the NFCe branch. A Nothing sTipo throws
            ' here and the method returns an empty string. An unknown type adds no type filter.
            Select Case sTipo.ToUpper.Replace(" ", "").Trim
                Case FormAdm.Adm.SAT.ToString.ToUpper.Trim
                    ' SAT terminals require model '59' and NFCe terminals model '65', on top of
                    ' the printer code; the NFe, GNFeDesktopTXT and InvoicyWS types filter only by
                    ' printer code.
                    Terminal = Terminal & " AND T.COD_IMPRESSORA_FISCAL ='" & sCodTerminal & "'" & vbCrLf & " AND T.NRO_MODELO='59'" & vbCrLf
                Case FormAdm.Adm.NFCe.ToString.ToUpper.Trim
                    Terminal = Terminal & "  AND T.COD_IMPRESSORA_FISCAL ='" & sCodTerminal & "'" & vbCrLf & "  AND T.NRO_MODELO='65'"
                Case FormAdm.Adm.NFe.ToString.ToUpper.Trim, FormAdm.Adm.GNFeDesktopTXT.ToString.ToUpper.Trim,
                 FormAdm.Adm.InvoicyWS.ToString.ToUpper.Trim
                    Terminal = Terminal & " AND T.COD_IMPRESSORA_FISCAL ='" & sCodTerminal & "'" & vbCrLf
                Case FormAdm.Adm.FARMACIAPOPULAR.ToString.ToUpper.Trim
                    ' This branch ignores sCodTerminal and only excludes printer code 'M'.
                    Terminal = Terminal & " AND T.COD_IMPRESSORA_FISCAL <> 'M'" & vbCrLf
            End Select

            If sTerminal <> String.Empty Then
                Terminal = Terminal & "  AND T.COD_TERMINAL='" & sTerminal & "'"
            End If

            ' Sorting by CONVERT(INT, ...) orders codes numerically, so '2' comes before '10';
            ' every code returned must be numeric for the conversion to succeed.
            Terminal = Terminal & " ORDER BY CONVERT(INT,T.COD_TERMINAL) "

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
