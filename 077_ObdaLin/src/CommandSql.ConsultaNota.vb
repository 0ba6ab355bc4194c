' Builds the SQL text used to read store, product, fiscal, promotion and invoice data, plus one
' UPDATE for product stock curves. Every method is shared and stateless: it only concatenates
' fixed SQL with optional filters and returns the string, leaving execution to the caller. Filters
' come in two forms. Named parameters such as @CODLOJA, @DTAULTALTERACAO and @CODPROMOCAO must be
' bound by whoever runs the command. Caller values placed directly in the text are wrapped in
' quotes after doubling any single quote. Most methods catch exceptions and return String.Empty,
' so callers should treat an empty result as "no query".
Partial Public Class CommandSql

    Public Shared Function ImpressorasFiscal() As String

        Try

            Return " SELECT " & _
                   " COD_IMPRESSORAS_FISCAL, " & _
                   " DSC_IMPRESSORAS_FISCAL, " & _
                   " DSC_COMPLEMENTO, " & _
                   " DSC_AUXILIAR, " & _
                   " COD_LOJA, " & _
                   " DTA_ULT_ALTERACAO  " & _
                   " FROM TB_IMPRESSORAS_FISCAL " & _
                   " WHERE COD_LOJA=@CODLOJA " & _
                   " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            ' This fallback turns any failure into an empty string rather than an exception, and
            ' the same pattern repeats in most methods below.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reads kit rows for one store, with an optional changed-since filter, using caller values
    ''' written into the text rather than parameters.
    ''' </summary>
    Public Shared Function Kit(ByVal sDtaUlt As String, ByVal sCodLoja As String) As String

        Try

            ' The store filter is always present, even for an empty sCodLoja, which yields
            ' COD_LOJA = '' and matches only rows whose store code is empty.
            Kit = " SELECT " & _
                  " COD_KIT, " & _
                  " COD_PRODUTO, " & _
                  " QTA_PEDIDO, " & _
                  " COD_LOJA " & _
                  " FROM TB_KIT " & _
                  " WHERE " & _
                  " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'"

            ' The date is joined with AND because a WHERE already exists. VB string comparison
            ' treats Nothing as equal to String.Empty, so a Nothing date also skips this filter.
            If sDtaUlt <> String.Empty Then
                Kit = Kit & _
                      " AND DTA_ULT_ALTERACAO >= '" & Replace(sDtaUlt, "'", "''") & "' "
            End If

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reads discount limits for all stores, and the rows carry user, product line and commission
    ''' group codes.
    ''' </summary>
    Public Shared Function Limitador_Desconto(ByVal sDtLimitador As String) As String

        Try

            Limitador_Desconto = " SELECT " & vbNewLine & _
                                 " COD_LOJA , " & vbNewLine & _
                                 " COD_GRUPO_COMISSAO, " & vbNewLine & _
                                 " COD_LINHA_PRODUTO, " & vbNewLine & _
                                 " PER_DESCONTO, " & vbNewLine & _
                                 " COD_USUARIO, " & vbNewLine & _
                                 " DTA_ULT_ALTERACAO " & vbNewLine & _
                                 " FROM TB_LIMITADOR_DESCONTO  " & vbNewLine

            ' The value of sDtLimitador is never written into the SQL; only whether it is
            ' non-empty decides whether the @DTAULTALTERACAO filter appears, so a caller passing a
            ' date must also bind that parameter.
            If sDtLimitador <> String.Empty Then
                Limitador_Desconto = Limitador_Desconto & _
                                     " WHERE " & vbNewLine & _
                                     " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function Linha_Produto() As String

        Try

            Return " SELECT " & _
                   " COD_LINHA_PRODUTO, " & _
                   " DSC_LINHA_PRODUTO, " & _
                   " FLAG_DESCONTO, " & _
                   " ISNULL(PER_DESCONTO,0) AS PER_DESCONTO " & _
                   " FROM TB_LINHA_PRODUTO " & _
                   " WHERE " & _
                   " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Checks one lot of a product in a store and returns its quantity and status. Only lots with
    ''' status 'A' match, so an empty result means the lot is absent or not in that status.
    ''' </summary>
    Public Shared Function Lote(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sCodLote As String) As String

        Try

            ' All three keys are embedded as quoted literals with single quotes doubled. For
            ' example, a lot code of 12'A becomes '12''A'.
            Return " SELECT " & _
                   " QTA_LOTE, " & _
                   " STATUS_LOTE" & _
                   " FROM TB_LOTE " & _
                   " WHERE " & _
                   " STATUS_LOTE = 'A' AND " & _
                   " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & _
                   " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & _
                   " NRO_LOTE = '" & Replace(sCodLote, "'", "''") & "' "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function


    Public Shared Function Milhagem_Premio() As String

        Try

            Return " SELECT " & _
                   " COD_MILHAGEM_PREMIO, " & _
                   " DSC_MILHAGEM_PREMIO, " & _
                   " ISNULL(QTD_MILHAGEM_PREMIO,0) AS QTD_MILHAGEM_PREMIO, " & _
                   " DTA_ULT_ALTERACAO  " & _
                   " FROM TB_MILHAGEM_PREMIO " & _
                   " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Lists MVA records with null state and interstate percentages turned into 0, optionally
    ''' limited to recent changes, and always sorted by description.
    ''' </summary>
    Public Shared Function Mva_Produto(ByVal sDtUlt As String) As String

        Try

            Mva_Produto = " SELECT " & _
                          " COD_MVA, " & _
                          " DSC_MVA, " & _
                          " ISNULL(PER_ESTADUAL,0) AS PER_ESTADUAL, " & _
                          " ISNULL(PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL," & _
                          " COD_LOJA " & _
                          " FROM TB_MVA "

            ' As in Limitador_Desconto, the date string only switches the parameterized filter on;
            ' its contents are not used, so @DTAULTALTERACAO must be bound when it is non-empty.
            If sDtUlt <> String.Empty Then
                Mva_Produto = Mva_Produto & _
                              " WHERE " & _
                              " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If

            ' ORDER BY has to come after the optional WHERE, which is why it is added last. With
            ' an empty date the text ends "FROM TB_MVA ORDER BY DSC_MVA".
            Mva_Produto = Mva_Produto & _
                          " ORDER BY DSC_MVA"

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Finds classification codes that occur more than once in TB_CLASSIFICACAO by grouping on the
    ''' code and keeping groups with more than one row. There is no Try block here, unlike most
    ''' methods.
    ''' </summary>
    Public Shared Function Ncm_Duplicado() As String

        Ncm_Duplicado = " SELECT " & _
                        " COD_CLASSIFICACAO " & _
                        " FROM TB_CLASSIFICACAO " & _
                        " GROUP BY COD_CLASSIFICACAO " & _
                        " HAVING COUNT(*) > 1" & vbNewLine

    End Function

    Public Shared Function NFE() As String

        NFE = " SELECT " & vbNewLine & _
              " NRO_NFE, " & vbNewLine & _
              " COD_LOJA, " & vbNewLine & _
              " STS_NFE, " & vbNewLine & _
              " NRO_SERIE, " & vbNewLine & _
              " NRO_MODELO, " & vbNewLine & _
              " COD_USUARIO_SISTEMA, " & vbNewLine & _
              " DTA_ULT_ALTERACAO " & vbNewLine & _
              " FROM TB_NFE " & vbNewLine & _
              " WHERE " & vbNewLine & _
              " COD_LOJA = @CODLOJA " & _
              vbNewLine & _
              " ORDER BY NRO_NFE "

    End Function

    ''' <summary>
    ''' Builds the invoice-header read, turning null quantities and monetary values into 0. Both the
    ''' changed-since date and the store code are optional and are written into the text as quoted
    ''' literals.
    ''' </summary>
    Public Shared Function Nota(ByVal sDtalt As String, ByVal sCodLoja As String) As String

        Try

            Nota = " SELECT " & vbNewLine & _
              " TB_NOTA.COD_LOJA, " & vbNewLine & _
              " TB_NOTA.COD_RELACIONA, " & vbNewLine & _
              " TB_NOTA.COD_FRETE, " & vbNewLine & _
              " TB_NOTA.COD_MAQ, " & vbNewLine & _
              " TB_NOTA.DSC_ADICIONAL, " & vbNewLine & _
              " TB_NOTA.DSC_BAIRRO, " & vbNewLine & _
              " TB_NOTA.DSC_COMPLEMENTO_TRANS, " & vbNewLine & _
              " TB_NOTA.DSC_ENDERECO_TRANS, " & vbNewLine & _
              " TB_NOTA.DSC_FANTASIA_TRANS, " & vbNewLine & _
              " TB_NOTA.DSC_INSCRICAO_TRANS, " & vbNewLine & _
              " TB_NOTA.DSC_MARCA_TRANS, " & vbNewLine & _
              " TB_NOTA.DSC_MUNICIPIO_TRANS, " & vbNewLine & _
              " TB_NOTA.DTA_EMISSAO, " & vbNewLine & _
              " TB_NOTA.DTA_HRA_NOTA, " & vbNewLine & _
              " TB_NOTA.DTA_VENCIMENTO, " & vbNewLine & _
              " TB_NOTA.FLAG_SITUACAO, " & vbNewLine & _
              " TB_NOTA.FLAG_RELACIONA, " & vbNewLine & _
              " TB_NOTA.IDE_PEDIDO, " & vbNewLine & _
              " TB_NOTA.IDE_NOTA, " & vbNewLine & _
              " TB_NOTA.KEY_ELETRONICA, " & vbNewLine & _
              " TB_NOTA.KEY_VALIDACAO, " & vbNewLine & _
              " TB_NOTA.NRO_CEP, " & vbNewLine & _
              " TB_NOTA.NRO_CFOP, " & vbNewLine & _
              " TB_NOTA.NRO_CNPJ, " & vbNewLine & _
              " TB_NOTA.NRO_CNPJ_TRANS, " & vbNewLine & _
              " TB_NOTA.NRO_FONE_TRANS, " & vbNewLine & _
              " TB_NOTA.NRO_MODELO, " & vbNewLine & _
              " TB_NOTA.NRO_NOTA, " & vbNewLine & _
              " ISNULL(TB_NOTA.NRO_PERIODO,0) AS NRO_PERIODO, " & vbNewLine & _
              " TB_NOTA.NRO_SERIE, " & vbNewLine & _
              " TB_NOTA.NRO_SSERIE, " & vbNewLine & _
              " TB_NOTA.NRO_TRANS, " & vbNewLine & _
              " TB_NOTA.PLC_VEICULO, " & vbNewLine & _
              " ISNULL(TB_NOTA.QTA_PRODUTO,0) AS QTA_PRODUTO, " & vbNewLine & _
              " ISNULL(TB_NOTA.QTA_ITENS,0) AS QTA_ITENS, " & vbNewLine & _
              " ISNULL(TB_NOTA.QTA_PARCELA,0) AS QTA_PARCELA, " & vbNewLine & _
              " ISNULL(TB_NOTA.QTA_TRANS,0) AS QTA_TRANS, " & vbNewLine & _
              " ISNULL(TB_NOTA.QTA_PESO_LIQUIDO,0) AS QTA_PESO_LIQUIDO, " & vbNewLine & _
              " ISNULL(TB_NOTA.QTA_PESO_BRUTO,0) AS QTA_PESO_BRUTO, " & vbNewLine & _
              " TB_NOTA.UF_NOTA, " & vbNewLine & _
              " TB_NOTA.UF_TRANS, " & vbNewLine & _
              " TB_NOTA.UF_ENDERECO, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_BASE,0) AS VLR_BASE, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_DESCONTO_GERAL,0) AS VLR_DESCONTO_GERAL," & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_BRUTO,0) AS VLR_BRUTO, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_DESCONTO,0) AS VLR_DESCONTO, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_FRETE,0) AS VLR_FRETE, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_FRETE_TRANS,0) AS VLR_FRETE_TRANS, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_ICMS,0) AS VLR_ICMS, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_ISENTO,0) AS VLR_ISENTO, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_NOTA,0) AS VLR_NOTA, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_OUTROS,0) AS VLR_OUTROS, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_PARCELA,0) AS VLR_PARCELA, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_REPASSE,0) AS VLR_REPASSE, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_IPI,0) AS VLR_IPI, " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_SEGU,0) AS VLR_SEGU , " & vbNewLine & _
              " ISNULL(TB_NOTA.VLR_SUBSTITUIDO,0) AS VLR_SUBSTITUIDO, " & vbNewLine & _
              " TB_NOTA.COD_USUARIO_SISTEMA, " & vbNewLine & _
              " TB_NOTA.DTA_ULT_ALTERACAO  " & vbNewLine & _
              " FROM TB_NOTA " & vbNewLine

            ' The date filter is added first, so when present it is the one that opens the WHERE
            ' clause.
            If sDtalt <> String.Empty Then
                Nota = Nota & _
                       " WHERE TB_NOTA.DTA_ULT_ALTERACAO >= '" & Replace(sDtalt, "'", "''") & "' "
            End If

            ' The base SELECT contains no "WHERE", so finding that word means the date filter was
            ' added. For example, an empty date with store 03 gives "WHERE TB_NOTA.COD_LOJA =
            ' '03'", while both values give "WHERE ...DTA_ULT_ALTERACAO >= ... AND
            ' TB_NOTA.COD_LOJA = '03'".
            If sCodLoja <> String.Empty Then
                If Nota.IndexOf("WHERE") < 0 Then
                    Nota = Nota & _
                           " WHERE  TB_NOTA.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "
                Else
                    Nota = Nota & _
                           " AND TB_NOTA.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "
                End If
            End If

            ' The sort is appended after every filter so it stays the final clause, ordering
            ' headers by note date and time, then number.
            Nota = Nota & _
                   " ORDER BY TB_NOTA.DTA_HRA_NOTA, TB_NOTA.NRO_NOTA"

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reads the line items of stock movements, with up to four optional equality filters: movement
    ''' number, store, movement date and movement flag. Each filter is embedded as an escaped
    ''' literal, and with all four empty the query returns every row.
    ''' </summary>
    Public Shared Function NotaItens(ByVal sNrNota As String, ByVal sLoja As String, ByVal sDtaHraNota As String, ByVal sFlgMov As String) As String

        Try

            NotaItens = " SELECT " & vbNewLine & _
                        " COD_LOJA, " & vbNewLine & _
                        " COD_PRODUTO, " & vbNewLine & _
                        " NRO_MOVIMENTACAO, " & vbNewLine & _
                        " FLG_MOVIMENTACAO, " & vbNewLine & _
                        " DTA_MOVIMENTACAO, " & vbNewLine & _
                        " IDE_SEQFIS, " & vbNewLine & _
                        " DSC_PRODUTO, " & vbNewLine & _
                        " ISNULL(PER_DESC_1,0) AS PER_DESC_1, " & vbNewLine & _
                        " ISNULL(PER_DESC_2,0) AS PER_DESC_2, " & vbNewLine & _
                        " ISNULL(PER_DESC_3,0) AS PER_DESC_3, " & vbNewLine & _
                        " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1, " & vbNewLine & _
                        " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2, " & vbNewLine & _
                        " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3, " & vbNewLine & _
                        " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbNewLine & _
                        " ISNULL(VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbNewLine & _
                        " ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDIDO, " & vbNewLine & _
                        " ISNULL(VLR_TROCA, 0) AS VLR_TROCA," & vbNewLine & _
                        " COD_VENDEDOR, " & vbNewLine & _
                        " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine & _
                        " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbNewLine & _
                        " ISNULL(QTD_ESTOQUE,0) AS QTD_ESTOQUE, " & vbNewLine & _
                        " ISNULL(QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, " & vbNewLine & _
                        " NRO_CRM, " & vbNewLine & _
                        " COD_OCORRENCIA_ESTOQUE, " & vbNewLine & _
                        " FLG_PREMIO, " & vbNewLine & _
                        " STS_ITEM_MOVIMENTACAO, " & vbNewLine & _
                        " DSC_CLASSIFICACAO," & vbNewLine & _
                        " ISNULL(DIA_DURACAO,0) AS DIA_DURACAO," & vbNewLine & _
                        " DTA_DURACAO, " & vbNewLine & _
                        " IDE_MAQUINA, " & vbNewLine & _
                        " CURVA_ABCQ, " & vbNewLine & _
                        " CURVA_ABCV, " & vbNewLine & _
                        " CURVA_RANKQ, " & vbNewLine & _
                        " CURVA_RANKV, " & vbNewLine & _
                        " ISNULL(VLR_PMU,0) AS VLR_PMU, " & vbNewLine & _
                        " ISNULL(VLR_COMPRA,0) AS VLR_COMPRA, " & vbNewLine & _
                        " ISNULL(QTD_EMBALAGEM,0) AS QTD_EMBALAGEM, " & vbNewLine & _
                        " DSC_CLASSIFICACAO, " & vbNewLine & _
                        " NRO_CFOP, " & vbNewLine & _
                        " ISNULL(VLR_IPI,0) AS VLR_IPI, " & vbNewLine & _
                        " COD_TRIBUTACAO, " & vbNewLine & _
                        " COD_UNIDADE, " & vbNewLine & _
                        " COD_SITUACAO, " & vbNewLine & _
                        " ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine & _
                        " ISNULL(PER_SITUACAO,0) AS PER_SITUACAO, " & vbNewLine & _
                        " ISNULL(VLR_ICMS,0) AS VLR_ICMS, " & vbNewLine & _
                        " COD_MVA, " & vbNewLine & _
                        " VLR_MVA, " & vbNewLine & _
                        " NRO_CGCPF, " & vbNewLine & _
                        " ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDINDO, " & vbNewLine & _
                        " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine & _
                        " ISNULL(QTD_RECEBIDO,0) AS QTD_RECEBIDO, " & vbNewLine & _
                        " COD_ORIGEM, " & vbNewLine & _
                        " FLG_CGCPF, " & vbNewLine & _
                        " DSC_OPERACAO, " & vbNewLine & _
                        " COD_PIS, " & vbNewLine & _
                        " FLG_PIS, " & vbNewLine & _
                        " COD_COFINS, " & vbNewLine & _
                        " COD_ADMINISTRADOR, " & vbNewLine & _
                        " FLG_COFINS, " & vbNewLine & _
                        " FLG_OPERACAO, " & vbNewLine & _
                        " ISNULL(VLR_BASE,0) AS VLR_BASE, " & vbNewLine & _
                        " ISNULL(VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbNewLine & _
                        " FLG_PRIMEIRO, " & vbNewLine & _
                        " FLG_KIT, " & vbNewLine & _
                        " FLG_CONTROLE, " & vbNewLine & _
                        " NRO_LOTE, " & vbNewLine & _
                        " DTA_ULT_ALTERACAO " & vbNewLine & _
                        " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine


            ' Each of the four filter blocks uses the same rule: the first non-empty value opens
            ' WHERE and later ones add AND. For example, empty number and date with store 01 and
            ' flag S gives "WHERE COD_LOJA = '01' AND FLG_MOVIMENTACAO = 'S'".
            If sNrNota <> String.Empty Then
                If NotaItens.IndexOf("WHERE") < 0 Then
                    NotaItens = NotaItens & _
                                " WHERE " & vbNewLine & _
                                " NRO_MOVIMENTACAO = '" & Replace(sNrNota, "'", "''") & "' "
                Else
                    NotaItens = NotaItens & _
                                " AND NRO_MOVIMENTACAO = '" & Replace(sNrNota, "'", "''") & "' "
                End If
            End If

            If sLoja <> String.Empty Then
                If NotaItens.IndexOf("WHERE") < 0 Then
                    NotaItens = NotaItens & _
                                " WHERE " & vbNewLine & _
                                " COD_LOJA = '" & Replace(sLoja, "'", "''") & "' "
                Else
                    NotaItens = NotaItens & _
                                " AND COD_LOJA = '" & Replace(sLoja, "'", "''") & "' "
                End If
            End If

            If sDtaHraNota <> String.Empty Then
                If NotaItens.IndexOf("WHERE") < 0 Then
                    NotaItens = NotaItens & _
                                " WHERE " & vbNewLine & _
                                " DTA_MOVIMENTACAO = '" & Replace(sDtaHraNota, "'", "''") & "' "
                Else
                    NotaItens = NotaItens & _
                                " AND DTA_MOVIMENTACAO = '" & Replace(sDtaHraNota, "'", "''") & "' "
                End If
            End If

            If sFlgMov <> String.Empty Then
                If NotaItens.IndexOf("WHERE") < 0 Then
                    NotaItens = NotaItens & _
                                " WHERE " & vbNewLine & _
                                " FLG_MOVIMENTACAO = '" & Replace(sFlgMov, "'", "''") & "' "
                Else
                    NotaItens = NotaItens & _
                                " AND FLG_MOVIMENTACAO = '" & Replace(sFlgMov, "'", "''") & "' "
                End If
            End If

            ' Appended after all filters so the ORDER BY always follows the WHERE clause,
            ' whichever filters were used.
            NotaItens = NotaItens & _
                        " ORDER BY NRO_CFOP "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function Ocorrencia_Estoque() As String

        Try

            Return " SELECT " & _
                   " DSC_OCORRENCIA_ESTOQUE, " & _
                   " COD_OCORRENCIA_ESTOQUE, " & _
                   " TIP_OCORRENCIA_ESTOQUE, " & _
                   " FLAG_OPERACAO, " & _
                   " FLAG_PSICO " & _
                   " FROM TB_OCORRENCIA_ESTOQUE " & _
                   " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function Origem_Documento() As String

        Try

            Return " SELECT " & _
                   " COD_ORIGEM_DOCUMENTO, " & _
                   " DSC_ORIGEM_DOCUMENTO " & _
                   " FROM TB_ORIGEM_DOCUMENTO " & _
                   " WHERE " & _
                   " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function OperacaoFiscalClassificacao(sData As String) As String

        ' The LEFT OUTER JOIN keeps operations whose IDE_CFOP has no CFOP row, returning COD_CFOP
        ' as null for them. Null tax percentages and IPI values become 0.
        OperacaoFiscalClassificacao = " SELECT " & vbNewLine &
                                      " COD_CLASSIFICACAO, TB_OPERACAO_FISCAL.IDE_CFOP, TB_CFOP.COD_CFOP, COD_TRIBUTACAO, COD_SITUACAO, " &
                                      " FLG_TIPO_OPERACAO, FLG_OPERACAO, COD_ORIGEM, COD_MVA, ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," &
                                      " ISNULL(PER_SITUACAO,0) AS PER_SITUACAO, FLG_CGCPF, FLG_PRINCIPAL, FLG_ESTADO, " &
                                      " ISNULL(VLR_IPI,0) AS VLR_IPI, DSC_OPERACAO, FLG_DEFAULT, COD_PIS, FLG_PIS, COD_COFINS, FLG_COFINS, " & vbNewLine &
                                      " COD_LOJA, " & vbNewLine &
                                      " ISNULL(PER_DESONERADO,0) AS PER_DESONERADO, " &
                                      " ISNULL(FLG_DESONERADO,'') AS FLG_DESONERADO " &
                                      " FROM TB_OPERACAO_FISCAL" & vbNewLine &
                                      " LEFT OUTER JOIN TB_CFOP ON" & vbNewLine &
                                      " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP" & vbNewLine &
                                      " WHERE " &
                                      " COD_LOJA = @CODLOJA " & vbNewLine

        ' The clause can start with AND because WHERE COD_LOJA is always present. It ends up on a
        ' new line because the store clause ends with vbNewLine.
        If sData <> String.Empty Then
            OperacaoFiscalClassificacao = OperacaoFiscalClassificacao & " And TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO >= '" & Replace(sData, "'", "''") & "'"
        End If

    End Function

    Public Shared Function OperacaoFiscalClasfis(sData As String) As String

        Try

            OperacaoFiscalClasfis = " SELECT DISTINCT COD_CLASSIFICACAO" & vbNewLine &
                                    "  FROM TB_OPERACAO_FISCAL" & vbNewLine &
                                    " WHERE " &
                                    " COD_LOJA = @CODLOJA " & vbNewLine

            ' When sData is empty, codes are listed regardless of when they changed.
            If sData <> String.Empty Then
                OperacaoFiscalClasfis = OperacaoFiscalClasfis & " AND TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO >= '" & Replace(sData, "'", "''") & "'"
            End If

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function OperacaoFiscal(ByVal sClassificacao As String) As String

        Try

            OperacaoFiscal = " SELECT " & vbNewLine & _
                             " COD_CLASSIFICACAO, TB_OPERACAO_FISCAL.IDE_CFOP, TB_CFOP.COD_CFOP, COD_TRIBUTACAO, COD_SITUACAO, " & _
                             " FLG_TIPO_OPERACAO, FLG_OPERACAO, COD_ORIGEM, COD_MVA, ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & _
                             " ISNULL(PER_SITUACAO,0) AS PER_SITUACAO, FLG_CGCPF, FLG_PRINCIPAL, FLG_ESTADO, " & _
                             " ISNULL(VLR_IPI,0) AS VLR_IPI, DSC_OPERACAO, FLG_DEFAULT, COD_PIS, FLG_PIS, COD_COFINS, FLG_COFINS, COD_LOJA " & vbNewLine & _
                             " FROM TB_OPERACAO_FISCAL" & vbNewLine & _
                             "   LEFT OUTER JOIN TB_CFOP ON" & vbNewLine & _
                             "   TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP" & vbNewLine & _
                             " WHERE " & _
                             " COD_LOJA = @CODLOJA " & vbNewLine & _
                             " AND TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & Replace(sClassificacao, "'", "''") & "'"

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists PBM records, optionally only those changed on or after a date written into the text.
    ''' </summary>
    Public Shared Function PBM(ByVal sData As String) As String

        Try

            PBM = " SELECT  " & _
                  " COD_PBM,  " & _
                  " DSC_PBM,  " & _
                  " STATUS_PBM,  " & _
                  " DTA_ULT_ALTERACAO  " & vbNewLine & _
                  " FROM TB_PBM"

            ' The filter adds the only WHERE, so with an empty date the query returns the whole
            ' table.
            If sData <> String.Empty Then
                PBM = PBM & _
                      " WHERE DTA_ULT_ALTERACAO >='" & Replace(sData, "'", "''") & "'"
            End If

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function PIS() As String

        Try

            Return " SELECT " & _
                   " COD_PIS, " & _
                   " ISNULL(PER_PIS,0) AS PER_PIS, " & _
                   " FLAG_PIS  " & _
                   " FROM TB_PIS " & _
                   " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reads the chart of accounts, optionally limited to entries changed since a given date.
    ''' </summary>
    Public Shared Function PlanoContas(ByVal sDtAlteracao As String) As String

        Try

            PlanoContas = " SELECT " & _
                          " COD_PLANO_CONTAS, " & _
                          " DSC_PLANO_CONTAS, " & _
                          " DSC_COMPLEMENTO, " & _
                          " DSC_AUXILIAR, " & _
                          " COD_CENTRO_CUSTO, " & _
                          " FLG_AUTENTICAR, " & _
                          " FLG_OPERACAO, " & _
                          " COD_BANCO, " & _
                          " NRO_AGENCIA, " & _
                          " NRO_CONTA, " & _
                          " COD_TIPO_PLANO_CONTAS, " & _
                          " DTA_ULT_ALTERACAO  " & _
                          " FROM TB_PLANO_CONTAS "

            ' The emptiness test trims the value, so an all-blank date adds no filter, but the
            ' untrimmed value is what gets embedded. A Nothing argument throws on Trim, and the
            ' Catch then returns String.Empty.
            If sDtAlteracao.Trim <> String.Empty Then
                PlanoContas = PlanoContas & _
                              " WHERE DTA_ULT_ALTERACAO >= '" & Replace(sDtAlteracao, "'", "''") & "' "
            End If

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists the distinct classification descriptions used by basic products, skipping products
    ''' with a null or empty classification code, sorted by description. Because of the LEFT JOIN,
    ''' codes with no TB_CLASSIFICACAO row group under a null description.
    ''' </summary>
    Public Shared Function ProdClass() As String

        ProdClass = " SELECT  " & vbNewLine &
                    " DSC_CLASSIFICACAO " & vbNewLine &
                    " FROM TB_PRODUTO_BASICO B  " & vbNewLine &
                    " LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbNewLine &
                    " C.COD_CLASSIFICACAO = B.COD_CLASSIFICACAO " & vbNewLine &
                    " WHERE " & vbNewLine &
                    " B.COD_CLASSIFICACAO <> '' AND  " & vbNewLine &
                    " B.COD_CLASSIFICACAO IS NOT NULL " & vbNewLine &
                    " GROUP BY DSC_CLASSIFICACAO " & vbNewLine &
                    " ORDER BY C.DSC_CLASSIFICACAO " & vbNewLine

    End Function

    Public Shared Function Promocao(ByVal bData As Boolean) As String

        Try

            ' This part opens the first parenthesised branch, and the text is not valid until the
            ' later steps close it. The parentheses keep each optional date filter inside its own
            ' branch of the OR.
            Promocao = " SELECT " & _
                       " TB_PROMOCAO.COD_PROMOCAO, " & _
                       " TB_PROMOCAO.DSC_PROMOCAO, " & _
                       " TB_PROMOCAO.DTA_FIMVAL, " & _
                       " TB_PROMOCAO.DTA_INIVAL, " & _
                       " ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'A') AS STATUS_PROMOCAO, " & _
                       " TB_PROMOCAO.FLAG_TABELA, " & _
                       " ISNULL(TB_PROMOCAO.FLAG_IDENTIFICA,'N') AS FLAG_IDENTIFICA, " & _
                       " TB_PROMOCAO.FLAG_CRM, " & _
                       " TB_PROMOCAO.FLAG_CLI, " & _
                       " TB_PROMOCAO.FLAG_PROMOCAO, " & _
                       " TB_PROMOCAO.FLAG_SHARE, " & _
                       " ISNULL(TB_PROMOCAO.FLAG_ECOMMERCE,'N') AS FLAG_ECOMMERCE, " & _
                       " ISNULL(TB_PROMOCAO.PER_INDICE,0) AS PER_INDICE, " & _
                       " TB_PROMOCAO.DTA_ULT_ALTERACAO " & _
                       " FROM TB_PROMOCAO " & _
                       " LEFT OUTER JOIN TB_PROMO_LOJA ON " & _
                       " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & _
                       " WHERE " & _
                       " (TB_PROMOCAO.FLAG_SHARE = 'M' "
            ' When bData is True, the date condition is added to each branch separately, so both
            ' 'M' and 'L' promotions are limited to changes since @DTAULTALTERACAO.
            If bData = True Then
                Promocao = Promocao & _
                           " AND TB_PROMOCAO.DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If
            ' Closes the 'M' branch and opens the store-specific 'L' branch, which needs @CODLOJA
            ' bound.
            Promocao = Promocao & _
                        " ) OR " & _
                       " (TB_PROMO_LOJA.COD_LOJA = @CODLOJA AND " & _
                       " TB_PROMOCAO.FLAG_SHARE = 'L' "
            ' Same date condition as the first branch; if only one branch had it, the other would
            ' ignore the cutoff.
            If bData = True Then
                Promocao = Promocao & _
                           " AND TB_PROMOCAO.DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If
            ' This closing parenthesis balances the one opened for the 'L' branch.
            Promocao = Promocao & _
                       " )"

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reads the product-line discounts of one promotion, with an optional changed-since filter
    ''' selected by bData.
    ''' </summary>
    Public Shared Function Promocao_Linha(ByVal sCodPromo As String, ByVal bData As Boolean) As String

        Try

            ' The line code is aliased as COD_PRODUTO and VLR_FINAL is a constant 0, so the first
            ' six columns match Promocao_Produto in name and order.
            Promocao_Linha = " SELECT " & vbNewLine & _
                             " TB_PROMO_LINHA.COD_LINHA_PRODUTO AS COD_PRODUTO, " & vbNewLine & _
                             " TB_PROMO_LINHA.COD_PROMOCAO, " & vbNewLine & _
                             " ISNULL(TB_PROMO_LINHA.NRO_DESCONTO,0) AS NRO_DESCONTO, " & vbNewLine & _
                             " 0 AS VLR_FINAL, " & vbNewLine & _
                             " TB_PROMO_LINHA.STATUS_PRODUTO," & vbNewLine & _
                             " TB_PROMO_LINHA.DTA_ULT_ALTERACAO" & vbNewLine & _
                             " FROM TB_PROMO_LINHA " & vbNewLine & _
                             "  WHERE " & vbNewLine & _
                             " TB_PROMO_LINHA.COD_PROMOCAO = '" & Replace(sCodPromo, "'", "''") & "'"

            ' When bData is True, the caller must also bind @DTAULTALTERACAO. The promotion code
            ' is always an embedded literal.
            If bData = True Then
                Promocao_Linha = Promocao_Linha & _
                                 " AND TB_PROMO_LINHA.DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Public Shared Function Promocao_Produto(ByVal sCodLoja As String, ByVal bData As Boolean) As String

        Try

            Promocao_Produto = " SELECT " & _
                               " COD_PRODUTO, " & _
                               " COD_PROMOCAO, " & _
                               " ISNULL(NRO_DESCONTO,0) AS NRO_DESCONTO, " & _
                               " ISNULL(VLR_FINAL,0) AS VLR_FINAL, " & _
                               " STATUS_PRODUTO, " & _
                               " DTA_ULT_ALTERACAO, " & _
                               " ISNULL(QTD_PAGUE,0) AS QTD_PAGUE, " & _
                               " ISNULL(QTD_COMPRE,0) AS QTD_COMPRE " & _
                               " FROM TB_PROMO_PRODUTO " & _
                               " WHERE " & _
                               " COD_PROMOCAO = @CODPROMOCAO "

            ' The date filter depends only on bData. The store argument does not appear in the
            ' generated text.
            If bData = True Then
                Promocao_Produto = Promocao_Produto & _
                               " AND TB_PROMO_PRODUTO.DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds the UPDATE that writes the four curve fields (ABC quantity/value and rank
    ''' quantity/value) and the calculated demand for one product in one store.
    ''' </summary>
    Public Shared Function Quinz() As String

        Try

            ' All seven values are named parameters, and the caller must bind every one. The WHERE
            ' on product plus store limits the change to matching TB_PRODUTO_ESTOQUE rows.
            Quinz = " UPDATE TB_PRODUTO_ESTOQUE SET " & _
                    " CURVA_ABCQ = @CURVAABCQ, " & _
                    " CURVA_ABCV = @CURVAABCV, " & _
                    " CURVA_RANKQ = @CURVARANKQ, " & _
                    " CURVA_RANKV = @CURVARANKV, " & _
                    " QTA_DEMANDA_CALCULADA = @QTADEMANDACALCULADA " & _
                    " WHERE " & _
                    " COD_PRODUTO = @CODPRODUTO AND " & _
                    " COD_LOJA = @CODLOJA "

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

End Class
