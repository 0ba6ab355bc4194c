Public Class ComandoEtq

    ''' <summary>
    ''' Returns the label list query. With an empty or Nothing code every label row is a candidate,
    ''' and bPromo only changes the result in that case.
    ''' </summary>
    Public Shared Function Etiqueta(ByVal sNroEtq As String, bPromo As Boolean) As String
        Try
            Etiqueta = " SELECT " & vbCrLf &
                       " NRO_ETIQUETA, " & vbCrLf &
                       " DSC_TAMANHO, " & vbCrLf &
                       " DSC_IMPRESSORA, " & vbCrLf &
                       " DSC_OBSERVACAO, " & vbCrLf &
                       " FLG_ETIQUETA, " & vbCrLf &
                       " QTD_ETIQUETAS, " & vbCrLf &
                       " FLG_BARRA " & vbCrLf &
                       " FROM TB_ETIQUETAS " & vbCrLf

            ' VB compares Nothing as equal to String.Empty here, so a Nothing code takes the same
            ' path as "". A given code must match exactly, with its quotes doubled, so a value
            ' like 1'2 becomes '1''2' in the SQL.
            If sNroEtq <> String.Empty Then
                Etiqueta += " WHERE  NRO_ETIQUETA ='" & Replace(sNroEtq, "'", "''") & "' "
            ElseIf bPromo = False Then
                ' When all labels are listed without promotion ones, codes '017' and '018' are
                ' left out. With bPromo True and no code, no WHERE exists yet at this point.
                Etiqueta += " WHERE  NRO_ETIQUETA <> '017'AND NRO_ETIQUETA <> '018' "
            End If

            ' The base SELECT holds no WHERE, so this check only detects whether one of the two
            ' branches above added one, and then either opens a WHERE or extends it with AND.
            ' Example: sNroEtq "" with bPromo True gives WHERE NRO_ETIQUETA NOT IN ('0047'), while
            ' sNroEtq "5" gives WHERE NRO_ETIQUETA ='5' AND NRO_ETIQUETA NOT IN ('047').
            If Etiqueta.IndexOf("WHERE") < 0 Then
                Etiqueta += " WHERE " & vbCrLf &
                            " NRO_ETIQUETA NOT IN ('0047') " & vbCrLf
            Else
                Etiqueta += " AND NRO_ETIQUETA NOT IN ('047') " & vbCrLf
            End If

            ' The label codes are text, so the cast makes them sort by number ('2' before '10').
            ' For that to work, every NRO_ETIQUETA in the result must convert to an integer when
            ' the query runs.
            Etiqueta += " ORDER BY CAST(NRO_ETIQUETA AS INT) "
        Catch ex As Exception
            ' Any exception while building yields an empty string, which callers must treat as no
            ' query rather than run.
            Etiqueta = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the field lines of label layouts for one label code, or for every label when the
    ''' code is empty or Nothing, with the code quoted the same way as in Etiqueta.
    ''' </summary>
    Public Shared Function Etiqueta_Campos(ByVal sNroEt As String) As String
        Try
            Etiqueta_Campos = " SELECT  " & vbCrLf &
                              " NRO_ETIQUETA, " & vbCrLf &
                              " IDE_SEQFIS, " & vbCrLf &
                              " DSC_lINHA " & vbCrLf &
                              " FROM " & vbCrLf &
                              " TB_ETIQUETA_CAMPOS " & vbCrLf
            If sNroEt <> String.Empty Then
                Etiqueta_Campos += " WHERE  NRO_ETIQUETA = '" & Replace(sNroEt, "'", "''") & "' "
            End If


            ' Ordering only by IDE_SEQFIS keeps one label's lines in sequence. When no code is
            ' given, lines of different labels that share a sequence number sort next to each
            ' other.
            Etiqueta_Campos += " ORDER BY IDE_SEQFIS " & vbCrLf

        Catch ex As Exception
            Etiqueta_Campos = String.Empty
        End Try
    End Function

    Shared Function SelectProduto(ByVal oSel As Almevik.ProPublicas.PadraoSelecao) As String

        Try
            ' Both demand columns are multiplied by oSel.dDias, which is written as a literal.
            ' ToString follows the current culture, so a comma decimal separator is turned into a
            ' dot for SQL: 1,5 becomes 1.5, and a demand of 10 then yields 15. The fiscal join
            ' picks the row flagged FLG_PRINCIPAL = 'S' for the product's classification in the
            ' same store as the stock row.
            SelectProduto = " SELECT " & vbCrLf &
                            " TB_PRODUTO_BASICO.COD_PRODUTO,  " & vbCrLf &
                            " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
                            " TB_PRODUTO_BASICO.DSC_TECNICO, " & vbCrLf &
                            " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE,  " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM,  " & vbCrLf &
                            " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbCrLf &
                            " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,  " & vbCrLf &
                            " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf &
                            " TB_FABRICANTE.DSC_FANTASIA,  " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & oSel.dDias.ToString.Replace(",", ".") & ",0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & oSel.dDias.ToString.Replace(",", ".") & " ,0) AS QTA_DEMANDA_INFORMADA,  " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE,  " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA,0) AS QTA_FALTA, " & vbCrLf &
                            " TB_OPERACAO_FISCAL.COD_TRIBUTACAO,  " & vbCrLf &
                            " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,   " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_ABCV,  " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,   " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_RANKV,  " & vbCrLf &
                            " TB_PRODUTO_BASICO.COD_ATRIBUTO_1,  " & vbCrLf &
                            " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbCrLf &
                            " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbCrLf &
                            " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,  " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,  " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_ABCV,  " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.CURVA_RANKV,  " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA,  " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA,  " & vbCrLf &
                            " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU,  " &
                           " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
                            " TB_GRUPO_PRODUTO.DSC_GRUPO_PRODUTO " & vbCrLf &
                            " FROM TB_PRODUTO_BASICO " & vbCrLf &
                            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON  " & vbCrLf &
                            " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                            " LEFT OUTER JOIN TB_ATRIBUTO_1 ON   " & vbCrLf &
                            " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf &
                            " LEFT OUTER JOIN TB_ATRIBUTO_2 ON   " & vbCrLf &
                            " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf &
                            " LEFT OUTER JOIN TB_FABRICANTE ON   " & vbCrLf &
                            " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
                            " LEFT OUTER JOIN TB_LINHA_PRODUTO ON   " & vbCrLf &
                            " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf &
                            " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " &
                            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " &
                            " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " &
                            " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf &
                            " LEFT OUTER JOIN TB_GRUPO_PRODUTO ON  " & vbCrLf &
                            " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO " & vbCrLf

            ' With a promotion code, the promotion, its store links and its product rows are
            ' joined. The WHERE keeps rows only when the promotion is shared (FLAG_SHARE = 'M') or
            ' linked to @CODLOJA. TB_PROMO_PRODUTO is left-joined with no WHERE condition, so
            ' products outside the promotion still appear with nulls there.
            If oSel.sCodPromo <> String.Empty Then
                SelectProduto += " LEFT OUTER JOIN TB_PROMOCAO ON " & vbCrLf &
                                 " TB_PROMOCAO.COD_PROMOCAO = '" & Replace(oSel.sCodPromo, "'", "''") & "' " & vbCrLf &
                                 " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                                 " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " &
                                 " LEFT OUTER JOIN TB_PROMO_PRODUTO ON " & vbCrLf &
                                 " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                                 " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf &
                                 " WHERE " & vbCrLf &
                                 " TB_PROMOCAO.COD_PROMOCAO = '" & Replace(oSel.sCodPromo, "'", "''") & "' AND " & vbCrLf &
                                 " (TB_PROMOCAO.FLAG_SHARE = 'M' OR TB_PROMO_LOJA.COD_LOJA = @CODLOJA ) AND " & vbCrLf &
                                 " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbCrLf
            Else
                ' Filtering on TB_PRODUTO_ESTOQUE.COD_LOJA drops products that have no stock row
                ' for the store. In both branches this makes the outer join to stock act like an
                ' inner join.
                SelectProduto += " WHERE " & vbCrLf &
                                 " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbCrLf
            End If

            ' This call receives the query text and oSel before ORDER BY is added. ORDER BY has to
            ' stay the last clause of the statement, so any selection text must go in before it.
            Almevik.StringConexao.RetornaSelecao(SelectProduto, oSel, False)

            SelectProduto += " ORDER BY DSC_PRODUTO " & vbCrLf

        Catch ex As Exception
            ' As in the other builders, a failure yields an empty string rather than an exception.
            SelectProduto = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' The parameters are untyped and passed ByRef, so they arrive as Object and are turned into
    ''' text with CStr, where Nothing becomes "". iQuery picks the query shape, and any value other
    ''' than 1 or 2 returns an empty string. There is no exception handling here, so a failing CStr
    ''' conversion reaches the caller.
    ''' </summary>
    Shared Function SelecaoIndividual(ByRef sCodProd, ByRef sCodLoja, ByRef iQuery) As String
        Select Case iQuery

            Case 1
                ' Returns one product in one store, with money and quantity columns cut to fixed
                ' decimals. ROUND with a non-zero third argument truncates, so a VALOR_VENDA of
                ' 12.3456 gives VALOR_VENDA 12.345 and UNITARIO 12.34. Null stock values read as
                ' 0, and the store condition discards products that have no stock row for that
                ' store.
                SelecaoIndividual = " SELECT " & vbCrLf &
                                    " TB_PRODUTO_BASICO.DSC_PRODUTO AS DSC_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.DSC_TECNICO AS DSC_TECNICO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_PRODUTO AS COD_PRODUTO," & vbCrLf &
                                    "	TB_ATRIBUTO_1.DSC_ATRIBUTO_1 AS ATRIBUTO1," & vbCrLf &
                                    "	TB_ATRIBUTO_2.DSC_ATRIBUTO_2 AS ATRIBUTO2," & vbCrLf &
                                    "	TB_FABRICANTE.DSC_FANTASIA AS FABRICANTE," & vbCrLf &
                                    "	TB_TIPO_PRODUTO.DSC_TIPO_PRODUTO AS TIPO," & vbCrLf &
                                    "	TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO AS ENDERECO," & vbCrLf &
                                    " CONVERT(DECIMAL (12,3), ROUND(ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0),3,1)) AS PER_MARGEM," & vbCrLf &
                                    "	CONVERT(DECIMAL (12,3), ROUND(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0),3,1)) AS VALOR_COMPRA," & vbCrLf &
                                    "	CONVERT(DECIMAL (12,3), ROUND(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0),3,1)) AS VALOR_VENDA," & vbCrLf &
                                    "	CONVERT(DECIMAL (12,3), ROUND(ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0),3,1)) AS QTA_EMBALAGEM," & vbCrLf &
                                    "	CONVERT(INTEGER,ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0)) AS QTA_ESTOQUE," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR,0) AS CONVERSOR," & vbCrLf &
                                    "	CONVERT(DECIMAL (12,2), ROUND(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0),2,1)) AS UNITARIO" & vbCrLf &
                                    " FROM TB_PRODUTO_BASICO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON" & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_ATRIBUTO_1 ON" & vbCrLf &
                                    "	TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_ATRIBUTO_2 ON" & vbCrLf &
                                    "	TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_FABRICANTE ON" & vbCrLf &
                                    "	TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_LINHA_PRODUTO ON" & vbCrLf &
                                    "	TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_TIPO_PRODUTO ON" & vbCrLf &
                                    "	TB_TIPO_PRODUTO.COD_TIPO_PRODUTO = TB_PRODUTO_BASICO.COD_TIPO_PRODUTO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON" & vbCrLf &
                                    "	TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO" & vbCrLf &
                                    " WHERE	" & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_PRODUTO = '" + Replace(CStr(sCodProd), "'", "''") + "' AND " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA   = '" + Replace(CStr(sCodLoja), "'", "''") + "'"

            Case 2
                ' Returns the full record of each listed product that is active (STATUS_PRODUTO
                ' 'A') in the store. QTA_EMBALAGEM and PER_CONVERSOR default to 1, and VLR_FINAL
                ' and VLR_PROMO are constant 0 columns. sCodProd may hold several comma-separated
                ' codes, which ListaCodigos converts. A product with several TB_PRODUTO_RELACIONA
                ' rows appears once per row, since that join has no further filter.
                SelecaoIndividual = " SELECT " & vbCrLf &
                                    " TB_FABRICANTE.DSC_FANTASIA," & vbCrLf &
                                    "	TB_ATRIBUTO_1.DSC_ATRIBUTO_1," & vbCrLf &
                                    "	TB_ATRIBUTO_2.DSC_ATRIBUTO_2," & vbCrLf &
                                    "	TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO," & vbCrLf &
                                    "	TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_LINHA_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_ATRIBUTO_1," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_ATRIBUTO_2," & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_FABRICANTE," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_UNIDADE," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.DSC_PRODUTO," & vbCrLf &
                                    " TB_PRODUTO_BASICO.DSC_OBSERVACAO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.DSC_TECNICO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_TIPO_PRODUTO," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_CLASSIFICACAO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.FLAG_PROPRIO," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA," & vbCrLf &
                                    "	TB_PRODUTO_BASICO.FLG_REDUCAO," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.COD_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.COD_LOJA," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_COMPRA," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_ATUAL," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_VALIDADE," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.FLAG_MAXIMO," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.FLAG_CONTROLE," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.FLAG_KIT," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.CURVA_ABCQ," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.CURVA_ABCV," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.CURVA_RANKQ," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.CURVA_RANKV," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.FLAG_ENDERECO," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.FLG_MARGEM," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.COD_LOTE,  TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM, 0) AS PER_MARGEM," & vbCrLf &
                                    "	ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR," & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.STATUS_PRODUTO," & vbCrLf &
                                    "	TB_PRODUTO_DETALHE.DSC_DETALHE," & vbCrLf &
                                    "	TB_PRODUTO_DETALHE.DSC_OBS1," & vbCrLf &
                                    "	TB_PRODUTO_DETALHE.COD_DETALHE," & vbCrLf &
                                    " ISNULL(TB_PRODUTO_RELACIONA.QTD_DURACAO, 0) AS QTD_DURACAO," & vbCrLf &
                                    " TB_UNIDADE_MEDIDA.DSC_UNIDADE_MEDIDA, " & vbCrLf &
                                    " TB_CLASSIFICACAO.DSC_CLASSIFICACAO," & vbCrLf &
                                    "	TB_EMPRESAS.DSC_LOJA," & vbCrLf &
                                    "	TB_EMPRESAS.DSC_FANTASIA AS FANTASIA_EMPRESA, " & vbCrLf &
                                    "	VLR_FINAL = 0," & vbCrLf &
                                    " VLR_PROMO = 0, " & vbCrLf &
                                    "	TB_GRUPO_PRODUTO.DSC_GRUPO_PRODUTO" & vbCrLf &
                                    " FROM TB_PRODUTO_BASICO " & vbCrLf &
                                    "	LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON" & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO  " & vbCrLf &
                                    "	LEFT OUTER JOIN TB_CLASSIFICACAO ON" & vbCrLf &
                                    "	TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON" & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_PRODUTO_DETALHE ON" & vbCrLf &
                                    "	TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_EMPRESAS ON" & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_FABRICANTE ON" & vbCrLf &
                                    "	TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_LINHA_PRODUTO ON" & vbCrLf &
                                    "	TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_ATRIBUTO_1 ON" & vbCrLf &
                                    "	TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_ATRIBUTO_2 ON" & vbCrLf &
                                    "	TB_ATRIBUTO_2.COD_ATRIBUTO_2= TB_PRODUTO_BASICO.COD_ATRIBUTO_2" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON" & vbCrLf &
                                    "	TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO" & vbCrLf &
                                    "	LEFT OUTER JOIN TB_GRUPO_PRODUTO ON" & vbCrLf &
                                    "	TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO " & vbCrLf &
                                    " LEFT OUTER JOIN TB_UNIDADE_MEDIDA ON  TB_UNIDADE_MEDIDA.COD_UNIDADE_MEDIDA = TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA " & vbCrLf &
                                    " WHERE	" & vbCrLf &
                                    " TB_PRODUTO_BASICO.COD_PRODUTO IN (" + ListaCodigos(CStr(sCodProd)) + ") AND " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' AND " & vbCrLf &
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA = '" + Replace(CStr(sCodLoja), "'", "''") + "' " & vbCrLf

            Case Else
                SelecaoIndividual = String.Empty

        End Select


    End Function

    ''' <summary>
    ''' Turns a comma-separated list into SQL IN-list items, keeping single-quoted items intact even
    ''' when they contain commas. Blank or Nothing input returns an empty string.
    ''' </summary>
    Private Shared Function ListaCodigos(ByVal sLista As String) As String
        If sLista Is Nothing OrElse sLista.Trim() = String.Empty Then Return String.Empty
        Dim itens As New System.Collections.Generic.List(Of String)
        Dim atual As New System.Text.StringBuilder()
        ' emAspas tracks whether the scan is inside quotes. teveAspas records that the current
        ' item used quotes at all, which forces it to be emitted as text even if it looks numeric.
        Dim emAspas As Boolean = False
        Dim teveAspas As Boolean = False
        Dim i As Integer = 0
        ' The loop runs one step past the last character. That way the final item is flushed at i
        ' = Length even without a trailing comma, and even when a quote was left open.
        While i <= sLista.Length
            If i = sLista.Length OrElse (sLista(i) = ","c AndAlso Not emAspas) Then
                Dim valor As String = atual.ToString()
                Dim numero As Decimal
                ' Unquoted items are emitted bare when they parse in the invariant culture with an
                ' optional sign and a dot as the decimal point. Anything else, including an empty
                ' item, is quoted with its inner quotes doubled. Example: 12, 'A,B', x y,-3.5,,'7'
                ' gives 12,'A,B','xy',-3.5,'','7'.
                If Not teveAspas AndAlso Decimal.TryParse(valor, System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture, numero) Then
                    itens.Add(valor)
                Else
                    itens.Add("'" & valor.Replace("'", "''") & "'")
                End If
                ' The item state is reset for the next item. emAspas is left alone because a flush
                ' only happens outside quotes or at the end of the input.
                atual.Clear()
                teveAspas = False
            ElseIf sLista(i) = "'"c Then
                ' Inside quotes, a doubled quote stands for one literal quote and both characters
                ' are consumed, so 'O''Neil' reads as O'Neil and is emitted as 'O''Neil'. Outside
                ' quotes, each quote just toggles the state.
                If emAspas AndAlso i + 1 < sLista.Length AndAlso sLista(i + 1) = "'"c Then
                    atual.Append("'"c)
                    i += 1
                Else
                    emAspas = Not emAspas
                    teveAspas = True
                End If
            ElseIf emAspas OrElse Not Char.IsWhiteSpace(sLista(i)) Then
                atual.Append(sLista(i))
            End If
            i += 1
        End While
        ' The items are joined with commas and no spaces, in the order they appeared in the input.
        Return String.Join(",", itens)
    End Function

End Class
