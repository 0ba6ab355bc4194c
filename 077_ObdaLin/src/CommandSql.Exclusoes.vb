' Builds SQL Server (T-SQL) command text as plain strings, and the caller executes it: one group
' deletes or detaches records, the other reads tables for rows changed since a given moment.
' Values reach the SQL in one of two ways. Literal values are spliced in after passing through
' EscapaTexto, while other queries carry named parameters such as @CODLOJA, @COD_USU and
' @DTAULTALTERACAO that the caller must bind before running. Several deletes return a
' multi-statement batch separated only by line breaks, where the order of statements is
' deliberate. Builders wrapped in Try return an empty string on any exception, so an empty result
' means nothing should be executed.
Partial Public Class CommandSql

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so O'X
    ''' becomes O''X. Nothing becomes an empty string, so callers can pass unset values without a
    ''' null check. Only apostrophes are changed.
    ''' </summary>
    Private Shared Function EscapaTexto(sValor As String) As String
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' COD_LOJA is always part of the filter. Section, key, type and terminal narrow it only when
    ''' they are non-empty. In VB a Nothing string compares equal to String.Empty, so Nothing also
    ''' skips its filter. For example, store 01 with only sChave set to K gives WHERE COD_LOJA='01'
    ''' AND DSC_CHAVE='K'. With every optional argument empty, every configuration row of the store
    ''' is removed.
    ''' </summary>
    Public Shared Function DeletaConfiguracao(sSecao As String, sChave As String, sTipo As String, sTerminal As String, sLoja As String) As String
        Try
            Dim sSQL As String = " DELETE TB_CONFIGURACAO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_LOJA='" & EscapaTexto(sLoja) & "'" & vbNewLine

            If sSecao <> String.Empty Then sSQL = sSQL & " AND DSC_SECAO='" & EscapaTexto(sSecao) & "' " & vbNewLine
            If sChave <> String.Empty Then sSQL = sSQL & " AND DSC_CHAVE='" & EscapaTexto(sChave) & "'" & vbNewLine
            If sTipo <> String.Empty Then sSQL = sSQL & " AND FLG_TIPO='" & EscapaTexto(sTipo) & "'" & vbNewLine
            If sTerminal <> String.Empty Then sSQL = sSQL & " AND COD_TERMINAL='" & EscapaTexto(sTerminal) & "'" & vbNewLine

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Both the credit code and the store must match, so a code that is shared across stores is
    ''' deleted only for the given store.
    ''' </summary>
    Public Shared Function DeletaCrediario(sCrediario As String, sCodloja As String) As String
        Try
            Dim sSql As String = " DELETE TB_CREDIARIO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_CREDIARIO='" & EscapaTexto(sCrediario) & "' AND " & vbNewLine & _
                " COD_LOJA='" & EscapaTexto(sCodloja) & "'" & vbNewLine

            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Removes the manufacturer by code alone, with no store filter.
    ''' </summary>
    Public Shared Function DeletaFabricante(sCodFabricante As String) As String
        Try
            Dim sSQL As String = " DELETE TB_FABRICANTE " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_FABRICANTE='" & EscapaTexto(sCodFabricante) & "'"

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' All three keys must match, so only one group, line and store link is removed.
    ''' </summary>
    Public Shared Function DeletaGrupoComissaoLinha(sCodGrupo As String, sCodLinha As String, sCodLoja As String) As String
        Try
            Dim sSQL As String = " DELETE TB_GRUPO_COMISSAO_LINHA " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_GRUPO_COMISSAO='" & EscapaTexto(sCodGrupo) & "' AND " & vbNewLine & _
                " COD_LINHA_PRODUTO = '" & EscapaTexto(sCodLinha) & "' AND " & vbNewLine & _
                " COD_LOJA = '" & EscapaTexto(sCodLoja) & "'"

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Has no WHERE clause, so running it empties the whole tax table.
    ''' </summary>
    Public Shared Function DeletaImposto() As String
        Return " DELETE TB_IMPOSTO "
    End Function

    ''' <summary>
    ''' The whole fiscal printer row is identified by its code alone.
    ''' </summary>
    Public Shared Function DeletaImpFiscal(sImpFiscal As String) As String
        Try
            Dim sSql As String = " DELETE TB_IMPRESSORAS_FISCAL " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_IMPRESSORAS_FISCAL='" & EscapaTexto(sImpFiscal) & "'" & vbNewLine

            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' With an empty or Nothing product code the AND clause is not appended, and every lot of the
    ''' store is deleted.
    ''' </summary>
    Public Shared Function DeletaLote(sCodLoja As String, sCodProduto As String) As String
        Dim sSql As String = " DELETE TB_LOTE " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " COD_LOJA = '" & EscapaTexto(sCodLoja) & "' " & vbNewLine

        If sCodProduto <> String.Empty Then
            sSql &= " AND COD_PRODUTO = '" & EscapaTexto(sCodProduto) & "'"
        End If

        Return sSql
    End Function

    ''' <summary>
    ''' Removes one kit component row, matched on product, kit and store together.
    ''' </summary>
    Public Shared Function DeletaKit(sCodprod As String, sCodKit As String, sCodLoja As String) As String
        Dim sSQL As String = " DELETE TB_KIT " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " COD_PRODUTO = '" & EscapaTexto(sCodprod) & "' AND " & vbNewLine & _
            " COD_KIT = '" & EscapaTexto(sCodKit) & "' and " & vbNewLine & _
            " cod_loja = '" & EscapaTexto(sCodLoja) & "'" & vbNewLine

        Return sSQL
    End Function

    ''' <summary>
    ''' Has no WHERE clause and clears the kit table for every product and store.
    ''' </summary>
    Public Shared Function DeletaKitTotal() As String

        Return " DELETE TB_KIT " & vbNewLine
    End Function

    ''' <summary>
    ''' The UPDATE has no WHERE clause, so it first points every product at classification 'ZZ'. The
    ''' DELETE then removes every other classification. Running them in this order means no product
    ''' is left referencing a classification row that the second statement removes.
    ''' </summary>
    Public Shared Function DeletaNCM() As String
        Try
            Dim sSQL As String = " UPDATE TB_PRODUTO_BASICO SET COD_CLASSIFICACAO = 'ZZ' " & vbNewLine

            sSQL += " DELETE TB_CLASSIFICACAO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_CLASSIFICACAO <>'ZZ' " & vbNewLine

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes the store's TB_DADOS_OPERACAO rows first and its TB_OPERACAO_FISCAL rows second, in
    ''' one batch. The two-argument overload below touches only TB_OPERACAO_FISCAL.
    ''' </summary>
    Public Shared Function DeletaOperacaoFiscal(sLoja As String) As String
        Try
            Dim sSQL As String = " DELETE TB_DADOS_OPERACAO " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " COD_LOJA='" & EscapaTexto(sLoja) & "' " & vbNewLine

            sSQL &= " DELETE TB_OPERACAO_FISCAL " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_LOJA='" & EscapaTexto(sLoja) & "' " & vbNewLine

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Narrower overload that removes only the fiscal operation row for one classification in one
    ''' store, leaving TB_DADOS_OPERACAO untouched.
    ''' </summary>
    Public Shared Function DeletaOperacaoFiscal(sClassificao As String, sLoja As String) As String
        Try
            Dim sSQL As String = " DELETE TB_OPERACAO_FISCAL " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_LOJA='" & EscapaTexto(sLoja) & "' AND " & vbNewLine & _
                " COD_CLASSIFICACAO='" & EscapaTexto(sClassificao) & "'"

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' With both codes given, the batch first clears references to the plan in financial titles and
    ''' cash entries of that store, then deletes its sangria rows and the plan itself. Those last
    ''' two deletes filter by plan code only, so they apply in every store. If either argument is
    ''' empty, the else branch runs a cleanup that ignores both arguments.
    ''' </summary>
    Public Shared Function DeletaPlanodeContas(sCodLoja As String, sCodPlano As String) As String
        Dim sSQL As String

        If sCodLoja <> String.Empty AndAlso sCodPlano <> String.Empty Then
            sSQL = " UPDATE TB_TITULO_FINANCEIRO SET COD_PLANO_CONTAS = NULL WHERE COD_PLANO_CONTAS = '" & EscapaTexto(sCodPlano) & "' AND COD_LOJA = '" & EscapaTexto(sCodLoja) & "' " & vbNewLine

            sSQL &= " UPDATE TB_CAIXA SET COD_RELACIONADO = NULL WHERE COD_RELACIONADO = '" & EscapaTexto(sCodPlano) & "' and cod_loja = '" & EscapaTexto(sCodLoja) & "'" & vbNewLine

            sSQL &= " DELETE TB_DADOS_SANGRIA WHERE COD_PLANO_CONTAS = '" & EscapaTexto(sCodPlano) & "'" & vbNewLine

            sSQL &= " DELETE TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = '" & EscapaTexto(sCodPlano) & "'" & vbNewLine
        Else
            ' The correlated TOP 1 subquery yields NULL when no sangria row uses the plan. So this
            ' deletes every account plan that no sangria row references, in any store.
            sSQL = " DELETE TB_PLANO_CONTAS " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " (SELECT TOP 1 COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  WHERE " & _
            " COD_PLANO_CONTAS = TB_PLANO_CONTAS.COD_PLANO_CONTAS) IS NULL"
        End If

        Return sSQL
    End Function

    ''' <summary>
    ''' Deletes a product's dependent rows before its TB_PRODUTO_BASICO row, which comes last in the
    ''' batch. Most deletes filter by product and store. TB_PROMO_PRODUTO, TB_FCP_UF and the final
    ''' basic product delete filter by product only, so they act on every store. When bTroca is
    ''' true, the product's movement items and budget items in the store are also removed.
    ''' </summary>
    Public Shared Function DeletaProduto(sCodProduto As String, sCodloja As String, Optional bTroca As Boolean = False) As String
        Try
            Dim oSQL As String

            oSQL = " DELETE TB_PRODUTO_ESTOQUE " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

            oSQL &= " DELETE TB_INVENTARIO_PRODUTO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

            ' This WHERE has no line break before the condition, but the leading space after WHERE
            ' keeps the text valid.
            oSQL &= " DELETE TB_PROMO_PRODUTO " & vbNewLine & _
                " WHERE " & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "'" & vbNewLine

            oSQL &= " DELETE TB_CONTROLADO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

            oSQL &= " DELETE TB_INFO_ESTOQUE " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

            oSQL &= " DELETE TB_FCP_UF " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' " & vbNewLine

            oSQL &= " DELETE TB_REDUCAO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

            oSQL &= " DELETE TB_INFO_ESTOQUE " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

            oSQL &= " DELETE TB_KIT " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

            ' Movement and budget items are removed only when the caller passes bTroca. The
            ' default of False keeps that history.
            If bTroca Then
                oSQL &= " DELETE TB_ITENS_MOVIMENTACAO " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                    " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine

                oSQL &= " DELETE TB_ITENS_ORCAMENTO " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' AND " & vbNewLine & _
                    " COD_LOJA= '" & EscapaTexto(sCodloja) & "'" & vbNewLine
            End If

            oSQL &= " DELETE TB_PRODUTO_BASICO " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO='" & EscapaTexto(sCodProduto) & "' " & vbNewLine

            Return oSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' sPromo.Trim raises an exception when sPromo is Nothing. The Catch then turns that into an
    ''' empty string. A promotion code made only of blanks falls into the clear-everything branch at
    ''' the bottom. Inside the product branch, sAux is used both as a product code and as a product
    ''' line code, so one call removes whichever of the two matches.
    ''' </summary>
    Public Shared Function DeletaPromocao(sPromo As String, sAux As String, bProduto As Boolean, iCompre As Integer, iPague As Integer) As String
        Try
            Dim oSQL As String

            If sPromo.Trim <> String.Empty Then
                If bProduto Then
                    ' A positive iCompre limits the product delete to the row with those exact
                    ' quantities. For example, 3 and 2 give QTD_COMPRE = 3 AND QTD_PAGUE = 2. The
                    ' integers are concatenated unquoted because they are numeric. The line delete
                    ' is not narrowed by quantity.
                    If iCompre > 0 Then
                        oSQL = " DELETE TB_PROMO_PRODUTO " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " COD_PROMOCAO='" & EscapaTexto(sPromo) & "' AND " & vbNewLine & _
                            " COD_PRODUTO='" & EscapaTexto(sAux) & "' AND " & vbNewLine & _
                            " QTD_COMPRE = " & iCompre & " AND " & vbNewLine & _
                            " QTD_PAGUE = " & iPague & " " & vbNewLine

                        oSQL &= " DELETE TB_PROMO_LINHA WHERE COD_PROMOCAO='" & EscapaTexto(sPromo) & "' AND COD_LINHA_PRODUTO='" & EscapaTexto(sAux) & "'"
                    Else
                        oSQL = " DELETE TB_PROMO_PRODUTO WHERE COD_PROMOCAO='" & EscapaTexto(sPromo) & "' AND COD_PRODUTO='" & EscapaTexto(sAux) & "'" & vbNewLine & _
                            " DELETE TB_PROMO_LINHA WHERE COD_PROMOCAO='" & EscapaTexto(sPromo) & "' AND COD_LINHA_PRODUTO='" & EscapaTexto(sAux) & "'"
                    End If
                Else
                    'Exclusão de uma promoção
                    oSQL = " UPDATE TB_CLIENTE SET COD_PROMOCAO = NULL WHERE COD_PROMOCAO = '" & EscapaTexto(sPromo) & "'" & vbNewLine

                    oSQL &= " UPDATE TB_EMPRESAS SET COD_TABELA_PADRAO = NULL WHERE COD_TABELA_PADRAO = '" & EscapaTexto(sPromo) & "'" & vbNewLine

                    oSQL &= " DELETE TB_PROMO_LOJA WHERE COD_PROMOCAO='" & EscapaTexto(sPromo) & "'" & vbNewLine

                    oSQL &= " DELETE TB_PROMO_LINHA WHERE COD_PROMOCAO='" & EscapaTexto(sPromo) & "'" & vbNewLine

                    oSQL &= " DELETE TB_PROMO_PRODUTO WHERE COD_PROMOCAO='" & EscapaTexto(sPromo) & "'" & vbNewLine

                    oSQL &= " DELETE TB_PROMOCAO WHERE COD_PROMOCAO='" & EscapaTexto(sPromo) & "'"
                End If
            Else
                ' With no promotion code, every client and company promotion reference is cleared.
                ' The OR makes the condition true for any non-null value.
                oSQL = " UPDATE TB_CLIENTE SET COD_PROMOCAO = NULL WHERE COD_PROMOCAO <> '' OR COD_PROMOCAO IS NOT NULL " & vbNewLine

                oSQL &= " UPDATE TB_EMPRESAS SET COD_TABELA_PADRAO = NULL WHERE COD_TABELA_PADRAO <> '' OR COD_TABELA_PADRAO IS NOT NULL " & vbNewLine

                ' Only the store link for sAux is filtered by store. Promotion lines, products and
                ' promotions are then deleted for every store.
                oSQL &= " DELETE TB_PROMO_LOJA WHERE COD_LOJA='" & EscapaTexto(sAux) & "'" & vbNewLine

                oSQL &= " DELETE TB_PROMO_LINHA " & vbNewLine

                oSQL &= " DELETE TB_PROMO_PRODUTO " & vbNewLine

                oSQL &= " DELETE TB_PROMOCAO "
            End If

            Return oSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes only the document types that no client references. The correlated TOP 1 subquery
    ''' returns NULL when no client row uses the type.
    ''' </summary>
    Public Shared Function DeletaTipoDocumento() As String
        Dim sSql As String = " DELETE TB_TIPO_DOCUMENTO " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " (SELECT TOP 1 COD_TIPO_DOCUMENTO FROM TB_CLIENTE WHERE COD_TIPO_DOCUMENTO = TB_TIPO_DOCUMENTO.COD_TIPO_DOCUMENTO) IS NULL"

        Return sSql
    End Function

    ''' <summary>
    ''' Deletes only the plan types that no account plan uses, through the same NULL-subquery test.
    ''' </summary>
    Public Shared Function DeletaTipoPlanodeContas() As String
        Dim sSQL As String = " DELETE TB_TIPO_PLANO_CONTAS " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " (SELECT TOP 1 COD_PLANO_CONTAS FROM TB_PLANO_CONTAS  WHERE " & _
            " COD_TIPO_PLANO_CONTAS = TB_TIPO_PLANO_CONTAS.COD_TIPO_PLANO_CONTAS) IS NULL"

        Return sSQL
    End Function

    ''' <summary>
    ''' Has no WHERE clause and empties the unit of measure table.
    ''' </summary>
    Public Shared Function DeletaUnidadeMedida() As String
        Try
            Return "DELETE TB_UNIDADE_MEDIDA "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The user's access rows are deleted before the user row itself, in a single batch.
    ''' </summary>
    Public Shared Function DeletaUsuario(sCodUsuario As String) As String
        Try
            Dim sSQL As String = " DELETE TB_ACESSOS WHERE COD_USUARIO_SISTEMA = '" & EscapaTexto(sCodUsuario) & "'" & vbNewLine
            sSQL += " DELETE TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA='" & EscapaTexto(sCodUsuario) & "'"
            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function ZeraAlternativo() As String

        Dim sSql As String = " DELETE TB_CODIGO_ALTERNATIVO " & _
            " WHERE " & _
            " COD_LOJA = @CODLOJA"

        Return sSql

    End Function

    Public Shared Function ACESSO() As String
        Try
            Dim sSQL As String

            sSQL = "SELECT TOP 1 * FROM TB_ACESSOS WHERE LTRIM(RTRIM(COD_USUARIO_SISTEMA)) = @COD_USU " & _
                " AND ID_MODULO = @ID_MODULO AND LTRIM(RTRIM(COD_LOJA))=@COD_LOJA "

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns rows only when the trimmed ACESSO_TOTAL flag is exactly 'S'. An empty result means
    ''' the user has no such row for the store.
    ''' </summary>
    Public Shared Function ACESSO_TOTAL() As String
        Try
            Dim _Sql As String

            _Sql = "SELECT ACESSO_TOTAL FROM TB_ACESSOS WHERE LTRIM(RTRIM(COD_USUARIO_SISTEMA)) = @COD_USU " & _
                " AND  LTRIM(RTRIM(COD_LOJA))=@COD_LOJA " & _
                " AND  LTRIM(RTRIM(ACESSO_TOTAL))='S' "

            Return _Sql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Incremental read of the table: &gt;= includes rows whose DTA_ULT_ALTERACAO equals the bound
    ''' timestamp, so a row changed at that exact moment is read again.
    ''' </summary>
    Public Shared Function Acomp_Produto() As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & _
                " COD_ACOMP_PRODUTO, " & _
                " DSC_ACOMP_PRODUTO, " & _
                " FLAG_ACOMP, " & _
                " COD_GRUPO_PRODUTO " & _
                " FROM TB_ACOMP_PRODUTO " & _
                " WHERE " & _
                " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Apresentacao_Produto() As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & _
                " COD_APRESENTACAO, " & _
                " DSC_APRESENTACAO, " & _
                " COD_GRUPO_PRODUTO " & _
                " FROM TB_APRESENTACAO " & _
                " WHERE " & _
                " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Arquivo_Magnetico() As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & _
                " COD_ARQUIVO_MAGNETICO, " & _
                " DSC_ARQUIVO_MAGNETICO, " & _
                " STATUS_ARQUIVO_MAGNETICO, " & _
                " COD_LOJA " & _
                " FROM TB_ARQUIVO_MAGNETICO " & _
                " WHERE COD_LOJA=@CODLOJA " & _
                " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Atributo1_Produto() As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & _
                " COD_ATRIBUTO_1, " & _
                " DSC_ATRIBUTO_1 " & _
                " FROM TB_ATRIBUTO_1 " & _
                " WHERE " & _
                " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Incremental read of attribute 2, built the same way as attribute 1.
    ''' </summary>
    Public Shared Function Atributo2_produto() As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & _
                " COD_ATRIBUTO_2, " & _
                " DSC_ATRIBUTO_2 " & _
                " FROM TB_ATRIBUTO_2 " & _
                " WHERE " & _
                " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function AtuForBas() As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & _
                " COD_FABRICANTE, " & _
                " COD_INTERNO, " & _
                " DSC_BAIRRO, " & _
                " DSC_ESPECIALISTA, " & _
                " DSC_ENDERECO, " & _
                " DSC_FANTASIA, " & _
                " DSC_MUNICIPIO, " & _
                " DSC_RAZAO, " & _
                " COD_ORGAO, " & _
                " COD_ORGAOUF, " & _
                " NRO_CEP, " & _
                " CNPJCPF, " & _
                " INSCRICAO_ESTADUAL, " & _
                " DTA_VALIDADE, " & _
                " DDD_FAX, " & _
                " NRO_FAX, " & _
                " DDD_TELEFONE, " & _
                " NRO_TELEFONE, " & _
                " STATUS_FABRICANTE, " & _
                " COD_TIPO_FABRICANTE, " & _
                " FLAG_PRECO, " & _
                " FLAG_PEDIDO, " & _
                " FLAG_CONSIGNADO, " & _
                " FLAG_NOTA, " & _
                " FLAG_SISTEMA_PRECO, " & _
                " FLAG_SISTEMA_PEDIDO, " & _
                " FLAG_SISTEMA_NOTA, " & _
                " FLAG_CADASTRO, " & _
                " DSC_PRECO, " & _
                " DSC_PEDIDO_ENVIAR, " & _
                " DSC_PEDIDO_RECEBER, " & _
                " DSC_NOTA, " & _
                " DDD_CELULAR, " & _
                " NRO_CELULAR, " & _
                " NRO_AGENCIA, " & _
                " NRO_CONTA, " & _
                " DSC_EMAIL, " & _
                " DSC_SITE," & _
                " DSC_PEDIDO_PROGRAMA, " & _
                "  UF, FLAG_ESTOQUE, NRO_BANCO, " & _
                " DTA_ULT_ALTERACAO " & _
                " FROM TB_FABRICANTE " & _
                " WHERE " & _
                " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "  'Deixe desta forma!

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function AtuCodAlternativo(bData As Boolean) As String
        Try
            Dim sSQL As String = ""

            sSQL = " SELECT " & _
                " COD_PRODUTO, " & _
                " COD_ALTERNATIVO, " & _
                " DSC_ALTERNATIVO, " & _
                " COD_FABRICANTE, " & _
                " COD_LOJA, " & _
                " STATUS_ALTERNATIVO, " & _
                " DTA_ULT_ALTERACAO " & _
                " FROM TB_CODIGO_ALTERNATIVO " & _
                " WHERE " & _
                " COD_LOJA = @CODLOJA"

            If bData Then
                sSQL += " AND " & _
                " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' QTA_INFO is wrapped in ISNULL so that readers get 0 instead of NULL. The WHERE clause exists
    ''' only when bData is true. ORDER BY is appended after it either way, so it must stay the final
    ''' clause.
    ''' </summary>
    Public Shared Function AtuPrdBas(bData As Boolean) As String
        Try
            Dim sSQL As String

            sSQL = " SELECT " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbNewLine & _
                " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.DSC_TECNICO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_BASICO.QTA_INFO,0) AS QTA_INFO," & vbNewLine & _
                " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.FLAG_PROPRIO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & vbNewLine & _
                " TB_PRODUTO_BASICO.FLG_REDUCAO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.DTA_INCLUSAO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.DSC_OBSERVACAO, " & vbNewLine & _
                " TB_PRODUTO_BASICO.DSC_CEST, " & vbNewLine & _
                " TB_PRODUTO_BASICO.COD_LOJA_REMOTA " & vbNewLine & _
                " FROM TB_PRODUTO_BASICO " & vbNewLine

            If bData Then
                sSQL &= " WHERE " & vbNewLine & _
                " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO >= @DTAULTALTERACAO " & vbNewLine
            End If

            sSQL &= " ORDER BY DSC_PRODUTO " & vbNewLine 'Mantenha ordenado por este campo para evitar erros de INSERT ou UPDATE

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' The store is always filtered. Product, lower date and upper date are each added only when
    ''' non-empty, and the two dates bound DTA_ULT_ALTERACAO inclusively. For example, only sData
    ''' set gives rows changed on or after that date. The dates go in as quoted text, so the server
    ''' must accept their format. Numeric columns are wrapped in ISNULL, so they come back as 0
    ''' rather than NULL.
    ''' </summary>
    Public Shared Function AtuaPrdEs(sCodPrd As String, sLoja As String, sData As String, sDtLimite As String) As String
        Try
            Dim sSQL As String

            sSQL = " SELECT  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.COD_PRODUTO,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.COD_LOJA,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_COMPRA,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ATUAL,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_VALIDADE,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLG_MARGEM,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO,0) AS PORCENTO_DESCONTO ,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0 ) AS DESCONTO_MAXIMO,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1,0) AS VALOR_DESCONTO_1,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_ABCV,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.CURVA_RANKV,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLAG_KIT, " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLG_CONCILIACAO,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA,0) AS QTA_DEMANDA_INFORMADA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE,0) AS QTA_EMPE,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA,0) AS QTA_FALTA,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.COD_LOTE,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR,0) AS PER_CONVERSOR,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.QTD_CONCILIACAO,0) AS QTD_CONCILIACAO,  " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_SUBSTITUICAO_RETIDA, 0) AS VALOR_SUBSTITUICAO_RETIDA, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_ICMS_RETIDA, 0) AS VALOR_ICMS_RETIDA, " & vbNewLine & _
                " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_ICMS_SUBSTITUTO, 0) AS VALOR_ICMS_SUBSTITUTO, " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO,  " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.FLAG_FIDELIDADE " & vbNewLine & _
                " FROM TB_PRODUTO_ESTOQUE  " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & EscapaTexto(sLoja) & "' " & vbNewLine

            If sCodPrd <> String.Empty Then
                sSQL = sSQL & " AND TB_PRODUTO_ESTOQUE.COD_PRODUTO ='" & EscapaTexto(sCodPrd) & "'"
            End If

            If sData <> String.Empty Then
                sSQL = sSQL & " AND TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO >= '" & EscapaTexto(sData) & "'"
            End If

            If sDtLimite <> String.Empty Then
                sSQL = sSQL & " AND TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO <= '" & EscapaTexto(sDtLimite) & "'"
            End If

            ' ORDER BY is appended after all the optional filters, so it stays the final clause.
            sSQL &= " ORDER BY COD_PRODUTO "

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


End Class
