Imports Conexao.TabelasAuxiliares
Imports Conexao.ModDados
Imports System.Data.SqlClient

Partial Public Class CommandCnvsql

    ''' <summary>
    ''' Seleciona dados da tabela TB_TEF
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTEF
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectGerenciadorTEF() As String

        Try

            ' @CODTEF and @CODLOJA must both be bound. A TEF record is matched by code within one
            ' store only.
            Dim sSQL As String =
                " SELECT " &
                " COD_TEF, " &
                " DSC_TEF, " &
                " STATUS_TEF, " &
                " DSC_DESCRICAO,  " &
                " COD_LOJA,  " &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_TEF " &
                " WHERE COD_TEF=@CODTEF AND COD_LOJA=@CODLOJA"

            Return sSQL

        Catch ex As Exception

            ' On any exception the method returns an empty string instead of throwing, and every
            ' method in this file does the same. A caller must test for String.Empty before using
            ' the result as command text.
            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_GRUPO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumGrupoCliente
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectGrupoCliente() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_GRUPO, " &
                " DSC_GRUPO " &
                " FROM TB_GRUPO " &
                " WHERE COD_GRUPO=@CODGRUPO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_GRUPO_COMISSAO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumGrupoComissao
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectGrupoComissao() As String

        Try

            ' Returns the same columns as the overload taking sCodGrupo, but the code comes from
            ' the bound @CODGRUPOCOMISSAO instead of the text.
            Dim sSQL As String =
                " SELECT " &
                " COD_GRUPO_COMISSAO, " &
                " DSC_GRUPO_COMISSAO, " &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_GRUPO_COMISSAO " &
                " WHERE COD_GRUPO_COMISSAO=@CODGRUPOCOMISSAO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_GRUPO_COMISSAO
    ''' </summary>
    ''' <param name="sCodGrupo">Código do grupo de comissão</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectGrupoComissao(sCodGrupo As String) As String

        Try

            ' This overload places the code into the text as a quoted literal with single quotes
            ' doubled, so it needs no bound parameter. The parameterless overload returns the same
            ' columns but expects @CODGRUPOCOMISSAO to be bound.
            Dim sSQL As String =
                " SELECT " &
                " COD_GRUPO_COMISSAO, " &
                " DSC_GRUPO_COMISSAO, " &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_GRUPO_COMISSAO " &
                " WHERE COD_GRUPO_COMISSAO='" & Replace(sCodGrupo, "'", "''") & "'"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_GRUPO_PRODUTO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumGrupoProduto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectGrupoProduto() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_GRUPO_PRODUTO, " &
                " DSC_GRUPO_PRODUTO " &
                " FROM TB_GRUPO_PRODUTO " &
                " WHERE COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_INTER_ESTADUAL
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumICMS
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectIcms() As String

        Try

            ' All three parameters must be bound. The flag is part of the match, so a code with a
            ' different flag value yields no row even when code and store exist.
            Dim sSQL As String =
                " SELECT " &
                " COD_INTER_ESTADUAL, " &
                " DSC_INTER_ESTADUAL, " &
                " PER_ALIQUOTA, " &
                " FLAG_INTER_ESTADUAL, " &
                " COD_LOJA, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_INTER_ESTADUAL " &
                " WHERE " &
                " COD_INTER_ESTADUAL = @CODINTERESTADUAL AND " &
                " FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL AND " &
                " COD_LOJA = @CODLOJA "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Reads interstate ICMS rates by flag, store and code. It returns four columns, leaving out
    ''' COD_LOJA and DTA_ULT_ALTERACAO, which SelectIcms includes.
    ''' </summary>
    Public Shared Function SelectICMSEntradaSaida() As String

        Try

            ' COD_INTER_ESTADUAL and IDE_INTER_ESTADUAL are both compared with the one
            ' @CODINTERESTADUAL value, so a row matches only where both columns hold that value.
            ' Three parameters must be bound: @FLAGINTERESTADUAL, @CODLOJA and @CODINTERESTADUAL.
            Dim sSQL As String =
                " SELECT " &
                " COD_INTER_ESTADUAL, " &
                " DSC_INTER_ESTADUAL, " &
                " PER_ALIQUOTA, " &
                " FLAG_INTER_ESTADUAL " &
                " FROM TB_INTER_ESTADUAL " &
                " WHERE " &
                " FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL AND " &
                " COD_LOJA = @CODLOJA AND COD_INTER_ESTADUAL=@CODINTERESTADUAL AND IDE_INTER_ESTADUAL=@CODINTERESTADUAL"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TIPO_PRODUTO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTipoProduto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectIdprdsp() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_TIPO_PRODUTO, " &
                " DSC_TIPO_PRODUTO, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_TIPO_PRODUTO " &
                " WHERE " &
                " COD_TIPO_PRODUTO = @CODTIPOPRODUTO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_IMPRESSORAS_CHEQUE
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumImpressorasCheque
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectImpressorasCheque() As String

        Try

            ' @CODIMPRESSORASCHEQUE and @CODLOJA must both be bound. Check printers are kept per
            ' store.
            Dim sSQL As String =
                " SELECT " &
                " COD_IMPRESSORAS_CHEQUE, " &
                " DSC_IMPRESSORAS_CHEQUE, " &
                " DSC_COMPLEMENTO, " &
                " DSC_AUXILIAR, " &
                " COD_LOJA, " &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_IMPRESSORAS_CHEQUE " &
                " WHERE COD_IMPRESSORAS_CHEQUE=@CODIMPRESSORASCHEQUE AND COD_LOJA=@CODLOJA"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_IMPRESSORAS_FISCAL
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumImpressorasFiscal
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectImpressorasFiscal() As String

        Try

            ' Same shape as the check printer query, against TB_IMPRESSORAS_FISCAL.
            ' @CODIMPRESSORASFISCAL and @CODLOJA must both be bound.
            Dim sSQL As String =
                " SELECT " &
                " COD_IMPRESSORAS_FISCAL, " &
                " DSC_IMPRESSORAS_FISCAL, " &
                " DSC_COMPLEMENTO, " &
                " DSC_AUXILIAR, " &
                " COD_LOJA, " &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_IMPRESSORAS_FISCAL " &
                " WHERE COD_IMPRESSORAS_FISCAL=@CODIMPRESSORASFISCAL AND COD_LOJA=@CODLOJA"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_ITENS_MOVIMENTACAO
    ''' </summary>
    ''' <param name="sCodProduto">Código do produto</param>
    ''' <param name="sDtaMovimentacao">Data do movimento</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectItens(sCodProduto As String,
                                       sDtaMovimentacao As String) As String

        Try

            ' Each argument is embedded as a literal with its single quotes doubled, so a quote
            ' inside the value stays part of the string. The date argument is used twice with a
            ' time appended: for a value D the range runs from 'D 00:00:00' to 'D 23:59:59'. It
            ' must therefore hold a date without time, in a form the server still reads as a date
            ' once the time is added.
            Dim sSQL As String =
                " SELECT  COD_PRODUTO " &
                " FROM TB_ITENS_MOVIMENTACAO " &
                " WHERE " &
                " COD_PRODUTO = '" & Replace(sCodProduto, "'", "''") & "' AND " &
                " DTA_MOVIMENTACAO >= '" & Replace(sDtaMovimentacao, "'", "''") & " 00:00:00' AND " &
                " DTA_MOVIMENTACAO <= '" & Replace(sDtaMovimentacao, "'", "''") & " 23:59:59' "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabele TB_LINHA_PRODUTO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumLinhaProduto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectLinhaProduto() As String

        Try

            ' There is no WHERE clause, so this returns every product line, ordered by
            ' description, and binds no parameters. SelectLinpr reads a single line by
            ' @CODLINHAPRODUTO and adds DTA_ULT_ALTERACAO.
            Dim sSQL As String =
                " SELECT " &
                " COD_LINHA_PRODUTO, " &
                " DSC_LINHA_PRODUTO, " &
                " PER_DESCONTO, " &
                " FLAG_DESCONTO " &
                " FROM TB_LINHA_PRODUTO " &
                " ORDER BY DSC_LINHA_PRODUTO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_LINHA_PRODUTO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumLinhaProduto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectLinpr() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_LINHA_PRODUTO, " &
                " DSC_LINHA_PRODUTO, " &
                " PER_DESCONTO, " &
                " FLAG_DESCONTO, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_LINHA_PRODUTO " &
                " WHERE " &
                " COD_LINHA_PRODUTO = @CODLINHAPRODUTO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da Tabela TB_EMPRESAS
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumEmpresas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectLojas() As String

        Try

            ' Returns every store, ordered by code, and needs no parameters. SelectLoja returns
            ' the same columns narrowed to @CODLOJA.
            Dim sSQL As String =
                " SELECT " &
                " COD_LOJA, " &
                " DSC_LOJA " &
                " FROM TB_EMPRESAS " &
                " ORDER BY COD_LOJA "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da Tabela TB_EMPRESAS
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumEmpresas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectLoja() As String

        Try

            ' Reads one store by @CODLOJA with the same two columns that SelectLojas lists for all
            ' stores.
            Dim sSQL As String =
                " SELECT " &
                " COD_LOJA, " &
                " DSC_LOJA " &
                " FROM TB_EMPRESAS " &
                " WHERE " &
                " COD_LOJA = @CODLOJA "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da Tabela TB_LOTE
    ''' </summary>
    ''' <param name="sCodLoja">Código da loja</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectLoteMov(sCodLoja As String) As String

        Try

            ' Builds the next movement number for the store as MAX plus one. ISNULL turns the NULL
            ' from a store with no lots into 0, so the first number is 1, and a store whose
            ' highest number is 41 gets 42. MAX is applied to the column as stored, and only its
            ' result is converted to BIGINT.
            Dim sSQL As String =
                " SELECT " &
                " ISNULL(CONVERT(BIGINT,MAX(NRO_MOVIMENTACAO)),0) + 1 AS NRO_MOVIMENTACAO " &
                " FROM TB_LOTE " &
                " WHERE " &
                " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da Tabela TB_BRINDE
    ''' </summary>
    ''' <param name="sCodCliente">Código do cliente</param>
    ''' <param name="sCodConsumidor">Código do consumidor</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectMilhaS(sCodCliente As String,
                                        sCodConsumidor As String) As String

        Try

            ' The client code is always part of the filter. Only the consumer code is optional.
            Dim sSQL As String =
                " SELECT " &
                " IDE_BRINDE, " &
                " COD_CLIENTE, " &
                " COD_CONSUMIDOR, " &
                " QTD_PONTO  " &
                " FROM TB_BRINDE " &
                " WHERE COD_CLIENTE = '" & Replace(sCodCliente, "'", "''") & "'"


            ' An empty consumer code leaves this filter off and returns every TB_BRINDE row of the
            ' client. In Visual Basic a Nothing string compares equal to String.Empty, so Nothing
            ' takes the same path.
            If sCodConsumidor <> String.Empty Then

                sSQL &= " AND COD_CONSUMIDOR = '" & Replace(sCodConsumidor, "'", "''") & "' "

            End If

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_MILHAGEM_PREMIO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumMilhagemPremio
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectMilhagemPremio() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_MILHAGEM_PREMIO, " &
                " DSC_MILHAGEM_PREMIO, " &
                " QTD_MILHAGEM_PREMIO, " &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_MILHAGEM_PREMIO " &
                " WHERE COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_MVA
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumMVA
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectMVA() As String

        Try

            ' "COD_MVA, " has no leading space but stays apart from SELECT because " SELECT " ends
            ' in one. @CODMVA and @CODLOJA must both be bound.
            Dim sSQL As String =
                " SELECT " &
                "COD_MVA, " &
                " DSC_MVA, " &
                " PER_ESTADUAL, " &
                " PER_INTER_ESTADUAL, " &
                " COD_LOJA, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_MVA " &
                " WHERE " &
                " COD_MVA = @CODMVA AND " &
                " COD_LOJA = @CODLOJA "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabele TB_OCORRENCIA_ESTOQUE
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumOcorrenciaEstoque
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectOcorrenciaEstoque() As String

        Try

            ' Code and type must both match, so @TIPOCORRENCIAESTOQUE is bound along with
            ' @CODOCORRENCIAESTOQUE. A code looked up with another type returns no row.
            Dim sSQL As String =
                " SELECT " &
                " COD_OCORRENCIA_ESTOQUE, " &
                " DSC_OCORRENCIA_ESTOQUE, " &
                " TIP_OCORRENCIA_ESTOQUE, " &
                " FLAG_PSICO, " &
                " FLAG_OPERACAO " &
                " FROM TB_OCORRENCIA_ESTOQUE " &
                " WHERE COD_OCORRENCIA_ESTOQUE=@CODOCORRENCIAESTOQUE AND TIP_OCORRENCIA_ESTOQUE=@TIPOCORRENCIAESTOQUE"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_PLANO_CONTAS
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumPlanoContas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPlanoContas() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_PLANO_CONTAS, " &
                " DSC_PLANO_CONTAS, " &
                " DSC_COMPLEMENTO, " &
                " DSC_AUXILIAR, " &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_PLANO_CONTAS " &
                " WHERE COD_PLANO_CONTAS=@CODPLANOCONTAS"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_PBM
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumPBM
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPBM() As String

        Try

            ' The vbNewLine pieces only split the text into lines. SQL Server treats the breaks as
            ' whitespace, so the statement is the same as one joined with spaces.
            Dim sSQL As String =
                " SELECT " & vbNewLine &
                " COD_PBM, " & vbNewLine &
                " DSC_PBM, " & vbNewLine &
                " STATUS_PBM, " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_PBM " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_PBM=@CODPBM "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da TB_PRODUTO_BASICO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdbas() As String

        Try

            ' Only some pieces carry vbNewLine. "TB_PRODUTO_BASICO " still ends in a space, so it
            ' and " WHERE" remain separate tokens.
            Dim sSQL As String =
                " SELECT " &
                " COD_PRODUTO, " & vbNewLine &
                " DSC_PRODUTO " & vbNewLine &
                " FROM TB_PRODUTO_BASICO " &
                " WHERE" & vbNewLine &
                " COD_PRODUTO = @CODPRODUTO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_KIT
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdKit() As String

        Try

            ' TB_KIT is matched on product, kit and store together, and all three parameters must
            ' be bound. QTA_PEDIDO is the only non-key column returned.
            Dim sSQL As String =
                " SELECT " &
                " COD_KIT, " &
                " COD_PRODUTO, " &
                " QTA_PEDIDO, " &
                " COD_LOJA " &
                " FROM TB_KIT " &
                " WHERE " &
                " COD_PRODUTO = @CODPRODUTO AND " &
                " COD_KIT = @CODKIT AND " &
                " COD_LOJA = @CODLOJA "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da TB_CODIGO_ALTERNATIVO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdcod() As String

        Try

            ' All four conditions are joined with AND. @CODPRODUTO, @CODFABRICANTE, @CODLOJA and
            ' @CODALTERNATIVO must all be bound, or the command fails for an undeclared variable.
            Dim sSQL As String =
                " SELECT " & vbNewLine &
                " COD_PRODUTO, " & vbNewLine &
                " COD_ALTERNATIVO, " & vbNewLine &
                " DSC_ALTERNATIVO, " & vbNewLine &
                " COD_FABRICANTE, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " STATUS_ALTERNATIVO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_CODIGO_ALTERNATIVO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_PRODUTO = @CODPRODUTO AND " & vbNewLine &
                " COD_FABRICANTE = @CODFABRICANTE AND " & vbNewLine &
                " COD_LOJA = @CODLOJA AND " & vbNewLine &
                " COD_ALTERNATIVO = @CODALTERNATIVO " & vbNewLine

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Seleciona dados da tabela TB_PROMOCAO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdprdcpb(bLoja As Boolean) As String

        Try

            ' The LEFT OUTER JOIN yields one row per store linked to the promotion. A promotion
            ' with no linked store gives one row with a NULL COD_LOJA. A promotion linked to three
            ' stores comes back as three rows with the same promotion columns.
            Dim sSQL As String =
                " SELECT " &
                " TB_PROMOCAO.COD_PROMOCAO, " &
                " TB_PROMOCAO.DSC_PROMOCAO, " &
                " TB_PROMOCAO.DTA_FIMVAL, " &
                " TB_PROMOCAO.DTA_INIVAL, " &
                " TB_PROMOCAO.STATUS_PROMOCAO, " &
                " TB_PROMOCAO.FLAG_TABELA, " &
                " TB_PROMOCAO.FLAG_IDENTIFICA, " &
                " TB_PROMOCAO.FLAG_CRM, " &
                " TB_PROMOCAO.FLAG_CLI, " &
                " TB_PROMOCAO.FLAG_PROMOCAO, " &
                " TB_PROMOCAO.FLAG_SHARE, " &
                " TB_PROMOCAO.PER_INDICE, " &
                " TB_PROMOCAO.DTA_ULT_ALTERACAO, " &
                " TB_PROMO_LOJA.COD_LOJA " &
                " FROM TB_PROMOCAO " &
                " LEFT OUTER JOIN TB_PROMO_LOJA ON " &
                " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " &
                " WHERE " &
                " TB_PROMOCAO.COD_PROMOCAO = @CODPROMOCAO "

            ' With bLoja set, the filter on TB_PROMO_LOJA.COD_LOJA discards the unmatched NULL
            ' rows, so the join then behaves as an inner join. Only promotions with FLAG_SHARE 'L'
            ' remain. @CODLOJA is needed only in this case. The text is appended after an existing
            ' condition, so it must begin with AND.
            If bLoja Then

                sSQL &= " AND TB_PROMO_LOJA.COD_LOJA = @CODLOJA AND " &
                        " TB_PROMOCAO.FLAG_SHARE = 'L' "

            End If

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_PROMO_LINHA
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumPromoLinha
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdprcpLinha() As String

        Try

            ' Both @CODPROMOCAO and @CODLINHAPRODUTO must be bound. A line not attached to the
            ' promotion returns no row.
            Dim sSQL As String =
                " SELECT " &
                " COD_LINHA_PRODUTO, " &
                " COD_PROMOCAO, " &
                " NRO_DESCONTO, " &
                " STATUS_PRODUTO, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_PROMO_LINHA " &
                " WHERE " &
                " COD_PROMOCAO = @CODPROMOCAO AND " &
                " COD_LINHA_PRODUTO = @CODLINHAPRODUTO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_PROMO_PRODUTO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdprcp() As String

        Try

            ' Product-level promotion entry, keyed by promotion and product. SelectPrdprcpLinha
            ' reads the same columns from TB_PROMO_LINHA, keyed by promotion and product line.
            Dim sSQL As String =
                " SELECT " &
                " COD_PRODUTO, " &
                " COD_PROMOCAO, " &
                " NRO_DESCONTO, " &
                " STATUS_PRODUTO, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_PROMO_PRODUTO " &
                " WHERE " &
                " COD_PROMOCAO = @CODPROMOCAO AND " &
                " COD_PRODUTO = @CODPRODUTO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_PRODUTO_DETALHE
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumPrdDet
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdDet() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_DETALHE, " &
                " DSC_DETALHE, " &
                " STATUS_DETALHE, " &
                " DSC_OBS1, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_PRODUTO_DETALHE " &
                " WHERE " &
                " COD_DETALHE = @CODDETALHE "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da TB_PRODUTO_ESTOQUE
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdest() As String

        Try

            ' Returns only the key columns, so the result tells only whether the product has a
            ' stock row in that store.
            Dim sSQL As String =
                " SELECT " &
                " COD_PRODUTO, " & vbNewLine &
                " COD_LOJA " & vbNewLine &
                " FROM TB_PRODUTO_ESTOQUE " &
                " WHERE " & vbNewLine &
                " COD_PRODUTO = @CODPRODUTO AND " &
                " COD_LOJA = @CODLOJA "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_PRODUTO_FORNECEDOR
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdFor() As String

        Try

            ' The match is on product, manufacturer and store. @CODPRODUTO, @CODFABRICANTE and
            ' @CODLOJA must all be bound.
            Dim sSQL As String =
                " SELECT " &
                " COD_PRODUTO, " &
                " COD_FABRICANTE, " &
                " COD_LOJA, " &
                " STATUS_PROFAB, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_PRODUTO_FORNECEDOR " &
                " WHERE " &
                " COD_PRODUTO = @CODPRODUTO AND " &
                " COD_FABRICANTE = @CODFABRICANTE AND " &
                " COD_LOJA = @CODLOJA "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_PRODUTO_RELACIONA
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdRel(bNulo As Boolean) As String


        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_PRODUTO, " &
                " COD_DETALHE, " &
                " FLAG_DETALHE, " &
                " QTA_DETALHE, " &
                " DTA_ULT_DETALHE, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_PRODUTO_RELACIONA " &
                " WHERE " &
                " COD_PRODUTO = @CODPRODUTO AND "

            ' The base text ends in "AND ", so exactly one of these branches must follow it or the
            ' statement is incomplete. A null detail needs IS NULL because an equality test
            ' against NULL is never true under SQL Server's default ANSI_NULLS setting. In that
            ' branch @CODDETALHE is not referenced and need not be bound.
            If Not bNulo Then

                sSQL &= " COD_DETALHE = @CODDETALHE "

            Else

                sSQL &= " COD_DETALHE IS NULL "

            End If

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da Tabela TB_LOTE
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectPrdVenc(bNroMov As Boolean) As String

        Try

            ' Column names after the first have no leading space. The text stays valid because
            ' each preceding piece ends in ", ", and " FROM" supplies the space after QTA_ENTRADA.
            Dim sSQL As String =
                " SELECT " &
                " NRO_LOTE, " &
                "COD_PRODUTO, " &
                "STATUS_LOTE, " &
                "QTA_LOTE, " &
                "COD_LOJA, " &
                "DTA_VENCIMENTO, " &
                "DTA_FABRICACAO, " &
                "DTA_ULT_ALTERACAO, " &
                "NRO_MOVIMENTACAO, " &
                "DTA_MOVIMENTACAO, " &
                "QTA_ENTRADA" &
                " FROM TB_LOTE " &
                " WHERE " &
                " COD_PRODUTO = @CODPRODUTO AND " &
                " NRO_LOTE = @NROLOTE AND " &
                " COD_LOJA= @CODLOJA"

            ' @NROMOVIMENTACAO is referenced only when bNroMov is True. Without it, every row for
            ' that product, lot and store matches, whatever its movement number. The clause is
            ' appended after the store condition, so it starts with AND.
            If bNroMov Then

                sSQL &= " AND NRO_MOVIMENTACAO=@NROMOVIMENTACAO"

            End If

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_SETOR
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumSetorClientes
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectSetorClientes() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_SETOR, " &
                " DSC_SETOR " &
                " FROM TB_SETOR " &
                " WHERE COD_SETOR=@CODSETOR"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_SITUACAO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectSitTrib() As String

        Try

            ' Returns only DSC_SITUACAO for one code. A caller reading COD_SITUACAO from this
            ' result finds no such column.
            Dim sSQL As String =
                " SELECT " &
                " DSC_SITUACAO " &
                " FROM TB_SITUACAO " &
                " WHERE " &
                " COD_SITUACAO = @CODSITUACAO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_SITUACAO
    '''  
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumSituacaoTributaria
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectSituacaoTributaria() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_SITUACAO, " &
                " DSC_SITUACAO " &
                " FROM TB_SITUACAO " &
                " WHERE"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TIPO_CLIENTE
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTipoCliente
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTipoCliente() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_TIPO_CLIENTE, " &
                " DSC_TIPO_CLIENTE " &
                " FROM TB_TIPO_CLIENTE " &
                " WHERE COD_TIPO_CLIENTE=@CODTIPOCLIENTE"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TIPO_DOCUMENTO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTipoDocumento
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTipoDocumento() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_TIPO_DOCUMENTO, " &
                " DSC_TIPO_DOCUMENTO " &
                " FROM TB_TIPO_DOCUMENTO " &
                " WHERE COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TIPO_FABRICANTE
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTipoFornecedor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTipoFornecedor() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_TIPO_FABRICANTE, " &
                " DSC_TIPO_FABRICANTE " &
                " FROM TB_TIPO_FABRICANTE " &
                " WHERE COD_TIPO_FABRICANTE=@CODTIPOFABRICANTE"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TIPO_LIVRO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTipoLivro
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTipoLivro() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_TIPO_LIVRO, " &
                " DSC_TIPO_LIVRO ," &
                " DTA_ULT_ALTERACAO  " &
                " FROM TB_TIPO_LIVRO " &
                " WHERE COD_TIPO_LIVRO=@CODTIPOLIVRO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TIPO_OPERACAO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTipoOperacao
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTipoOperacao() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_TIPO_OPERACAO, " &
                " DSC_TIPO_OPERACAO " &
                " FROM TB_TIPO_OPERACAO " &
                " WHERE COD_TIPO_OPERACAO=@CODTIPOOPERACAO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da Tabela TB_TITULO
    ''' </summary>
    ''' <param name="sCodLoja">Código da loja</param>
    ''' <param name="sFlgTitulo">Flag do título</param>
    ''' <param name="sCodRelacionado">Código de relacionamento</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTitulo(sCodLoja As String,
                                        sFlgTitulo As String,
                                        sCodRelacionado As String) As String

        Try

            ' Uses the same next-number scheme as the lot query, but the scope is store, title
            ' flag and related code together. No matching title gives 0 + 1 = 1, and a highest
            ' title of 7 gives 8. Rows whose number SQL Server does not accept as numeric are
            ' filtered out before MAX, so they never decide the next value.
            Dim sSQL As String =
                " SELECT " &
                " ISNULL(MAX(CONVERT(BIGINT,NRO_TITULO_FINANCEIRO)),0) + 1 AS NRO_TITULO " &
                " FROM TB_TITULO_FINANCEIRO " &
                " WHERE " &
                " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " &
                " FLG_TITULO_FINANCEIRO = '" & Replace(sFlgTitulo, "'", "''") & "' AND " &
                " COD_RELACIONADO = '" & Replace(sCodRelacionado, "'", "''") & "' AND " &
                " ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1 "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tebela TB_TIPO_FABRICANTE
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTipoFabricante
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTpfor() As String

        Try

            ' Reads TB_TIPO_FABRICANTE like SelectTipoFornecedor, with the same @CODTIPOFABRICANTE
            ' parameter, but also returns DTA_ULT_ALTERACAO.
            Dim sSQL As String =
                " SELECT " &
                " COD_TIPO_FABRICANTE, " &
                " DSC_TIPO_FABRICANTE, " &
                " DTA_ULT_ALTERACAO " &
                " FROM TB_TIPO_FABRICANTE " &
                " WHERE " &
                " COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TRIBUTACAO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTrib() As String

        Try

            ' Returns only DSC_TRIBUTACAO. SelectTributos reads the same row and also returns
            ' COD_TRIBUTACAO, with the same @CODTRIBUTACAO parameter.
            Dim sSQL As String =
                " SELECT " &
                " DSC_TRIBUTACAO " &
                " FROM TB_TRIBUTACAO " &
                " WHERE " &
                " COD_TRIBUTACAO = @CODTRIBUTACAO"

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function


    ''' <summary>
    ''' Seleciona dados da tabela TB_TRIBUTACAO
    ''' 
    ''' Colunas que podem ser utilizadas conforme o conteúdo do Enum 
    ''' Conexao.ModEnumeradores.EnumTributos
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelectTributos() As String

        Try

            Dim sSQL As String =
                " SELECT " &
                " COD_TRIBUTACAO, " &
                " DSC_TRIBUTACAO " &
                " FROM TB_TRIBUTACAO " &
                " WHERE " &
                " COD_TRIBUTACAO=@CODTRIBUTACAO "

            Return sSQL

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

End Class
