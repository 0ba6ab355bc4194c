' Builds the SQL Server command text used to read and maintain a set of lookup and configuration
' tables, grouped into delete, insert, select and update sections. Each method is Shared and only
' returns a string; nothing here opens a connection or runs a command, so the caller binds every
' @NAME placeholder the text mentions and then executes it. Most texts take their values through
' those placeholders, while some splice values in as quoted literals through SqlTexto. Several
' methods return multi-statement batches, such as a delete followed by an audit insert into
' TB_DELETADO, an IF EXISTS insert-or-update block, or several SELECTs in a row, and these run as
' one command in the order written.
Imports System.Data.SqlClient
Imports System.Data
Imports TorneRia
Imports Almevik.ProPublicas

''' <summary>
''' Holds no fields of its own, so no state carries over between calls and the same text can be
''' built again for each execution. Methods wrapped in Try give back String.Empty when building the
''' text throws, so a caller should treat an empty result as "no command" rather than run it.
''' </summary>
Public Class Comando

    ''' <summary>
    ''' Prepares a value for use inside a single-quoted T-SQL literal by doubling each apostrophe:
    ''' a'b becomes a''b, and the server reads it back as one quote. Nothing becomes an empty
    ''' string, because calling Replace on Nothing would throw. Percent and underscore pass through
    ''' unchanged, so inside the LIKE filters further down they still act as wildcards.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        If sValor Is Nothing Then
            Return String.Empty
        End If
        Return sValor.Replace("'", "''")
    End Function

    'EXCLUI
    'EXCLUI
    'EXCLUI
    'EXCLUI
    Public Shared Function AcompanhamentoDelete() As String
        ' Removes one accompaniment row matched by its full key: the code, FLAG_ACOMP and the
        ' product group must all match, so the same code under another flag or group stays. The
        ' caller binds @CODACOMPPRODUTO, @FLAGACOMP and @CODGRUPOPRODUTO. T-SQL accepts DELETE
        ' without FROM, which is the form used throughout this section.
        Try
            AcompanhamentoDelete = "DELETE  TB_ACOMP_PRODUTO " &
                       "WHERE COD_ACOMP_PRODUTO=@CODACOMPPRODUTO AND FLAG_ACOMP=@FLAGACOMP AND COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO "

        Catch ex As Exception
            ' This Catch shape repeats through the class: any exception while the text is being
            ' built turns into String.Empty, and the caller gets an empty string instead of an
            ' exception. An empty command text is not a valid statement, so callers must check for
            ' it before executing.
            AcompanhamentoDelete = String.Empty
        End Try
    End Function

    Public Shared Function ApresentaProdutoDelete() As String
        ' Presentation rows are keyed by code plus product group, so both @CODAPRESENTACAO and
        ' @CODGRUPOPRODUTO must be bound. A row with the same code under a different group is left
        ' alone.
        Try
            ApresentaProdutoDelete = "DELETE  TB_APRESENTACAO " &
                       " WHERE  COD_APRESENTACAO=@CODAPRESENTACAO AND  COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO"

        Catch ex As Exception
            ApresentaProdutoDelete = String.Empty
        End Try
    End Function

    Public Shared Function ArquivoMagneticoDelete() As String
        ' Scoped by COD_LOJA as well as the code, so a delete issued for one loja leaves rows that
        ' carry the same code in other lojas.
        Try
            ArquivoMagneticoDelete = "DELETE TB_ARQUIVO_MAGNETICO " &
                                     "WHERE COD_ARQUIVO_MAGNETICO=@CODARQUIVOMAGNETICO AND COD_LOJA=@CODLOJA"

        Catch ex As Exception
            ArquivoMagneticoDelete = String.Empty
        End Try
    End Function

    Public Shared Function Atributo1Delete() As String
        Try
            ' Matches on the code alone. The text ends with a line break, so anything appended
            ' after it starts on a new line.
            Atributo1Delete = "DELETE  TB_ATRIBUTO_1 " &
                              "WHERE COD_ATRIBUTO_1=@CODATRIBUTO1 " & vbCrLf

        Catch ex As Exception
            Atributo1Delete = String.Empty
        End Try
    End Function

    Public Shared Function Atributo2Delete() As String
        Try
            ' Matches on COD_ATRIBUTO_2 alone; @CODATRIBUTO2 is the only parameter.
            Atributo2Delete = "DELETE  TB_ATRIBUTO_2 " &
                              "WHERE COD_ATRIBUTO_2=@CODATRIBUTO2"

        Catch ex As Exception
            Atributo2Delete = String.Empty
        End Try
    End Function

    Public Shared Function BalancaDelete() As String
        Try
            ' Like the other per-loja tables, the scale is removed only for the bound @CODLOJA, so
            ' identical codes in other lojas survive.
            BalancaDelete = "DELETE  TB_BALANCA " &
                            "WHERE COD_BALANCA=@CODBALANCA AND COD_LOJA=@CODLOJA"

        Catch ex As Exception
            BalancaDelete = String.Empty
        End Try
    End Function

    Public Shared Function CFOPDelete() As String
        Try
            ' Requires both IDE_CFOP and COD_CFOP to match. If the two bound values belong to
            ' different rows, nothing is deleted; CFOP below returns both columns so the caller
            ' can pass a consistent pair.
            CFOPDelete = "DELETE  TB_CFOP " &
                         "WHERE IDE_CFOP=@IDECFOP AND COD_CFOP=@CODCFOP"

        Catch ex As Exception
            CFOPDelete = String.Empty
        End Try
    End Function

    Public Shared Function ClassificacaoFiscalDelete() As String
        Try
            ' Deletes the classification by code only. Rows in TB_OPERACAO_FISCAL or
            ' TB_DADOS_OPERACAO that use the same code are not touched by this text.
            ClassificacaoFiscalDelete = "DELETE  TB_CLASSIFICACAO " &
                                        "WHERE COD_CLASSIFICACAO=@CODCLASSIFICACAO"

        Catch ex As Exception
            ClassificacaoFiscalDelete = String.Empty
        End Try
    End Function

    Public Shared Function ConsultaChequeDelete() As String
        Try
            ' Removes one cheque-consultation entry for one loja; both @CODCONSULTACHEQUE and
            ' @CODLOJA are needed.
            ConsultaChequeDelete = "DELETE  TB_CONSULTA_CHEQUE " &
                                   "WHERE COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE AND  COD_LOJA=@CODLOJA "

        Catch ex As Exception
            ConsultaChequeDelete = String.Empty
        End Try
    End Function

    Public Shared Function DeleteDadosOperacao(ByVal bProd As Boolean) As String
        ' Deletes TB_DADOS_OPERACAO rows that match the loja, the classification and four flags.
        ' When bProd is False no product condition is added, so every product row under that key
        ' is removed at once. There is no Try here, so any exception reaches the caller.
        DeleteDadosOperacao = " DELETE TB_DADOS_OPERACAO " & vbCrLf &
                             " WHERE " & vbCrLf &
                             " COD_LOJA = @CODLOJA AND " & vbCrLf &
                             " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf &
                             " FLG_OPERACAO = @FLGOPERACAO AND " & vbCrLf &
                             " FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND " & vbCrLf &
                             " FLG_CGCPF = @FLGCGCPF AND " & vbCrLf &
                             " FLG_ESTADO = @FLGESTADO " & vbCrLf

        ' With bProd True the text gains " AND COD_PRODUTO = @CODPRODUTO ", which needs its own
        ' binding and narrows the delete to a single product. DadosOperacao uses the same switch,
        ' so listing and deleting with the same bProd value act on the same set of rows.
        If bProd = True Then
            DeleteDadosOperacao = DeleteDadosOperacao & " AND COD_PRODUTO = @CODPRODUTO " & vbCrLf
        End If

    End Function

    Public Shared Function eCommerceDelete() As String
        Try
            ' Removes one e-commerce configuration of one loja. The multi-line layout changes
            ' nothing for the server; only the two parameters matter.
            eCommerceDelete = " DELETE " & vbCrLf &
                              "       TB_ECOMMERCE_CONFIG " & vbCrLf &
                              "    WHERE " & vbCrLf &
                              "       COD_LOJA = @CODLOJA AND " & vbCrLf &
                              "       COD_ECOMMERCE = @CODECOMMERCE "

        Catch ex As Exception
            eCommerceDelete = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds one or more INSERTs into TB_DELETADO, each stamped with the server's GETDATE(), with
    ''' every value spliced in as a literal rather than bound. iSeqFis is written as a bare number
    ''' and the text arguments are quoted through SqlTexto. For example, with sCodLoja empty and
    ''' three rows in dtLojas the result is three INSERT statements in a single batch, differing
    ''' only in COD_LOJA.
    ''' </summary>
    Public Shared Function DeletaTabdiv(ByVal sCodDel As String, ByVal sFlgDel As String,
                                        ByVal iSeqFis As Integer, ByVal sDscDel As String,
                                        ByVal dtLojas As DataTable, Optional sCodLoja As String = "") As String
        ' Starts empty so the loop can append, and so a dtLojas with zero rows leaves an empty
        ' string, which means there is nothing to run.
        DeletaTabdiv = String.Empty

        ' A non-empty sCodLoja gives exactly one row for that loja, and dtLojas is not read. VB
        ' string comparison treats Nothing as equal to the empty string, so a Nothing sCodLoja
        ' takes the per-row branch as well.
        If sCodLoja <> String.Empty Then
            DeletaTabdiv = " INSERT INTO TB_DELETADO( " & vbCrLf &
                           " COD_DELETADO, " & vbCrLf &
                           " DTA_DELETADO, " & vbCrLf &
                           " FLG_DELETADO, " & vbCrLf &
                           " COD_LOJA, " & vbCrLf &
                           " IDE_SEQFIS, " & vbCrLf &
                           " DSC_DELETADO) " & vbCrLf &
                           " VALUES( " & vbCrLf &
                           "'" & SqlTexto(sCodDel) & "', " & vbCrLf &
                           " GETDATE(), " & vbCrLf &
                           " '" & SqlTexto(sFlgDel) & "', " & vbCrLf &
                           " '" & SqlTexto(sCodLoja) & "', " & vbCrLf &
                           "" & iSeqFis & ", " & vbCrLf &
                           "'" & SqlTexto(sDscDel) & "')" & vbCrLf
        Else

            ' On this branch dtLojas must not be Nothing. The method has no Try, so reading Rows
            ' on a null table raises a NullReferenceException to the caller. The loop runs
            ' Rows.Count times, and zero rows leave the result empty.
            For iInd As Integer = 0 To dtLojas.Rows.Count - 1

                ' Each pass appends a complete statement ending in a line break, so the INSERTs
                ' stay apart in the batch. The loja value goes through ToString, so a DBNull cell
                ' in COD_LOJA becomes an empty quoted literal.
                DeletaTabdiv = DeletaTabdiv & " INSERT INTO TB_DELETADO( " & vbCrLf &
                           " COD_DELETADO, " & vbCrLf &
                           " DTA_DELETADO, " & vbCrLf &
                           " FLG_DELETADO, " & vbCrLf &
                           " COD_LOJA, " & vbCrLf &
                           " IDE_SEQFIS, " & vbCrLf &
                           " DSC_DELETADO) " & vbCrLf &
                           " VALUES( " & vbCrLf &
                           "'" & SqlTexto(sCodDel) & "', " & vbCrLf &
                           " GETDATE(), " & vbCrLf &
                           " '" & SqlTexto(sFlgDel) & "', " & vbCrLf &
                           " '" & SqlTexto(dtLojas.Rows(iInd).Item("COD_LOJA").ToString) & "', " & vbCrLf &
                           "" & iSeqFis & ", " & vbCrLf &
                           "'" & SqlTexto(sDscDel) & "')" & vbCrLf
            Next

        End If

    End Function

    Public Shared Function DetalheProdutoDelete() As String
        Try
            ' Removes a product detail by COD_DETALHE alone, whatever its STATUS_DETALHE.
            DetalheProdutoDelete = "DELETE  TB_PRODUTO_DETALHE " &
                                   " WHERE  COD_DETALHE=@CODDETALHE "

        Catch ex As Exception
            DetalheProdutoDelete = String.Empty
        End Try
    End Function

    Public Shared Function EndProdutoDelete() As String
        Try
            ' Removes a product address by its code; @CODENDERECOPRODUTO is the only parameter.
            EndProdutoDelete = "DELETE  TB_ENDERECO_PRODUTO " &
                               "WHERE COD_ENDERECO_PRODUTO=@CODENDERECOPRODUTO "

        Catch ex As Exception
            EndProdutoDelete = String.Empty
        End Try
    End Function

    Public Shared Function GavetasDelete() As String
        Try
            ' Removes a drawer entry by COD_GAVETAS; the table has no loja column in this text.
            GavetasDelete = "DELETE  TB_GAVETAS " &
                            "WHERE COD_GAVETAS=@CODGAVETAS "

        Catch ex As Exception
            GavetasDelete = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorNFeDelete() As String
        Try
            ' Deletes an NF-e entry only for the bound loja. GerenciadorNFeUpdate matches on the
            ' code alone, so deleting and updating can reach different sets of rows.
            GerenciadorNFeDelete = "DELETE TB_NFE_CAD " &
                                   "WHERE COD_NFE=@CODNFE AND COD_LOJA=@CODLOJA"

        Catch ex As Exception
            GerenciadorNFeDelete = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorTEFDelete() As String
        Try
            ' Deletes a TEF entry for one loja; the pair COD_TEF and COD_LOJA is also the key that
            ' GerenciadorTEFUpdate uses.
            GerenciadorTEFDelete = "DELETE  TB_TEF " &
                                   "WHERE COD_TEF=@CODTEF AND COD_LOJA=@CODLOJA"

        Catch ex As Exception
            GerenciadorTEFDelete = String.Empty
        End Try
    End Function

    Public Shared Function GrupoClienteDelete() As String
        Try
            ' Deletes a client group by COD_GRUPO.
            GrupoClienteDelete = "DELETE  TB_GRUPO " &
                                 "WHERE COD_GRUPO=@CODGRUPO"

        Catch ex As Exception
            GrupoClienteDelete = String.Empty
        End Try
    End Function

    Public Shared Function GrupoComissaoDelete() As String
        Try
            ' Deletes a commission group by its code.
            GrupoComissaoDelete = "DELETE  TB_GRUPO_COMISSAO " &
                                  "WHERE COD_GRUPO_COMISSAO=@CODGRUPOCOMISSAO"

        Catch ex As Exception
            GrupoComissaoDelete = String.Empty
        End Try
    End Function

    Public Shared Function GrupoProdutoDelete() As String
        Try
            ' Deletes a product group by its code. Accompaniment and presentation rows that refer
            ' to the group are not removed by this text.
            GrupoProdutoDelete = "DELETE  TB_GRUPO_PRODUTO " &
                                 "WHERE COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO"

        Catch ex As Exception
            GrupoProdutoDelete = String.Empty
        End Try
    End Function

    Public Shared Function ICMSRelacionadoDelete() As String
        Try
            ' Removes every relation row of the loja for the bound UF, whatever its PER_ORIGEM.
            ' ICMSRelacionadoUpdate keys rows by loja, UF and PER_ORIGEM, so one UF can hold
            ' several rows, and this text removes all of them together.
            ICMSRelacionadoDelete = "DELETE  TB_ICMS_RELACIONADO " &
                                      " WHERE  COD_LOJA=@CODLOJA AND UF=@UF"

        Catch ex As Exception
            ICMSRelacionadoDelete = String.Empty
        End Try
    End Function

    Public Shared Function ICMSInterestadualDelete() As String
        Try
            ' Matches on IDE_INTER_ESTADUAL, not on COD_INTER_ESTADUAL, so the caller needs the
            ' IDE value that ICMSEntradaSaida returns.
            ICMSInterestadualDelete = "DELETE  TB_INTER_ESTADUAL " &
                                      " WHERE  COD_LOJA=@CODLOJA AND " &
                                      " IDE_INTER_ESTADUAL=@IDEINTERESTADUAL"

        Catch ex As Exception
            ICMSInterestadualDelete = String.Empty
        End Try
    End Function

    Public Shared Function ImpressorasChequeDelete() As String
        Try
            ' Deletes a cheque printer for one loja. No TB_DELETADO row is written here, unlike
            ' the fiscal printer delete below.
            ImpressorasChequeDelete = "DELETE  TB_IMPRESSORAS_CHEQUE " &
                                      "WHERE COD_LOJA=@CODLOJA AND COD_IMPRESSORAS_CHEQUE=@CODIMPRESSORASCHEQUE"

        Catch ex As Exception
            ImpressorasChequeDelete = String.Empty
        End Try
    End Function
    Public Shared Function ImpressorasFiscalDelete() As String
        Try
            ' Deletes the fiscal printer and, in the same batch, records the deletion in
            ' TB_DELETADO with flag 'I' and IDE_SEQFIS 1. The record reuses @CODIMPRESSORASFISCAL
            ' and @CODLOJA, so the caller binds each of them once. The audit row is inserted
            ' whether or not the DELETE found a matching row.
            ImpressorasFiscalDelete = " DELETE " & vbCrLf &
                                      " TB_IMPRESSORAS_FISCAL " & vbCrLf &
                                      " WHERE " & vbCrLf &
                                      " COD_LOJA=@CODLOJA AND " & vbCrLf &
                                      " COD_IMPRESSORAS_FISCAL=@CODIMPRESSORASFISCAL " & vbCrLf

            ' The INSERT is appended after the DELETE's trailing line break. DTA_DELETADO keeps
            ' the full GETDATE() value, including the time, whereas PlanoContasDelete casts it
            ' down to a date.
            ImpressorasFiscalDelete = ImpressorasFiscalDelete & " INSERT INTO TB_DELETADO ( " & vbCrLf &
                                      "          COD_DELETADO, " & vbCrLf &
                                      "          FLG_DELETADO, " & vbCrLf &
                                      "          IDE_SEQFIS, " & vbCrLf &
                                      "          COD_LOJA, " & vbCrLf &
                                      "          DTA_DELETADO)" & vbCrLf &
                                      "          VALUES( " & vbCrLf &
                                      "          @CODIMPRESSORASFISCAL, " & vbCrLf &
                                      "          'I', " & vbCrLf &
                                      "          1, " & vbCrLf &
                                      "          @CODLOJA, " & vbCrLf &
                                      "          GETDATE()) " & vbCrLf

        Catch ex As Exception
            ImpressorasFiscalDelete = String.Empty
        End Try
    End Function

    Public Shared Function LinhaProdutoDelete() As String
        Try
            ' Removes only the product line row. LinhaProdutoUti lists the tables that can still
            ' refer to the code, and this text clears none of them.
            LinhaProdutoDelete = "DELETE TB_LINHA_PRODUTO " &
                                 "WHERE COD_LINHA_PRODUTO=@CODLINHAPRODUTO "

        Catch ex As Exception
            LinhaProdutoDelete = String.Empty
        End Try
    End Function

    Public Shared Function LinhaBloqDelete() As String
        Try
            ' Deletes every TB_LINHA_BLOQUEADA row for the line code, since the code is the only
            ' condition.
            LinhaBloqDelete = "DELETE TB_LINHA_BLOQUEADA " &
                                 "WHERE COD_LINHA_PRODUTO=@CODLINHAPRODUTO "

        Catch ex As Exception
            LinhaBloqDelete = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Unlinks a line from one selection and then drops the selection from TB_PADRAO_SELECAO once
    ''' no line refers to it any more. The line code is a parameter, while the selection code is
    ''' spliced in as a quoted literal three times.
    ''' </summary>
    Public Shared Function LinhaPadraoDelete(sCodSelecao As String) As String
        Try
            LinhaPadraoDelete = "DELETE TB_LINHA_PADRAO " &
                                " WHERE  COD_LINHA_PRODUTO=@CODLINHAPRODUTO AND COD_SELECAO='" & SqlTexto(sCodSelecao) & "'" & vbCrLf

            ' The COUNT runs after the DELETE in the same batch, so it already sees the removed
            ' row. For example, a selection whose only line was just unlinked counts 0 and is
            ' deleted, while one that had two lines counts 1 and stays. Putting the count first
            ' would see the row still there and would never remove a selection.
            LinhaPadraoDelete = LinhaPadraoDelete & " IF (SELECT COUNT(*) FROM TB_LINHA_PADRAO WHERE COD_SELECAO = '" & SqlTexto(sCodSelecao) & "') = 0" & vbCrLf &
                                "  BEGIN" & vbCrLf &
                                "     DELETE TB_PADRAO_SELECAO WHERE COD_SELECAO = '" & SqlTexto(sCodSelecao) & "'" & vbCrLf &
                                "  END"

        Catch ex As Exception
            LinhaPadraoDelete = String.Empty
        End Try
    End Function
    Public Shared Function MilhagemPremiosDelete() As String
        Try
            ' Deletes a mileage prize by its code.
            MilhagemPremiosDelete = "DELETE TB_MILHAGEM_PREMIO " &
                                    "WHERE COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO "

        Catch ex As Exception
            MilhagemPremiosDelete = String.Empty
        End Try
    End Function

    Public Shared Function MotivoEstornoDelete() As String
        Try
            ' Deletes a reversal reason by its code.
            MotivoEstornoDelete = "DELETE  TB_MOTIVO_ESTORNO " &
                                  "WHERE COD_MOTIVO_ESTORNO=@CODMOTIVOESTORNO"

        Catch ex As Exception
            MotivoEstornoDelete = String.Empty
        End Try
    End Function
    Public Shared Function OcorrenciaEstoqueDelete() As String
        Try
            ' Stock occurrences are keyed by code plus type, so @TIPOCORRENCIAESTOQUE must be
            ' bound too; the same code under another type is kept.
            OcorrenciaEstoqueDelete = "DELETE TB_OCORRENCIA_ESTOQUE " &
                                        "WHERE COD_OCORRENCIA_ESTOQUE=@CODOCORRENCIAESTOQUE AND TIP_OCORRENCIA_ESTOQUE=@TIPOCORRENCIAESTOQUE"


        Catch ex As Exception
            OcorrenciaEstoqueDelete = String.Empty
        End Try
    End Function

    Public Shared Function PBMDelete() As String
        Try
            ' Deletes a PBM entry by COD_PBM; no loja condition applies.
            PBMDelete = "DELETE TB_PBM " &
                        "WHERE COD_PBM=@CODPBM "

        Catch ex As Exception
            PBMDelete = String.Empty
        End Try
    End Function

    Public Shared Function PlanoContabeisDelete(iIde_Cfop As Integer, sCOD_LOJA As String) As String
        ' Deletes the TB_PLANO_CONTABEIS rows for one IDE_CFOP and loja, both spliced in as
        ' literals. The integer is wrapped in quotes, so 12 is sent as '12'. This is the same key
        ' that PlanoContabeis and PlanoContabeisInsert use. There is no Try, so errors reach the
        ' caller.
        PlanoContabeisDelete = " DELETE TB_PLANO_CONTABEIS" & vbCrLf &
                               " WHERE " & vbCrLf &
                               " IDE_CFOP = '" & iIde_Cfop & "' AND " & vbCrLf &
                               " COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "'" & vbCrLf
    End Function
    Public Shared Function PlanoContasDelete() As String
        Try
            ' Deletes the chart-of-accounts row and, in the same batch, writes a TB_DELETADO row
            ' with flag 'B', IDE_SEQFIS 1 and a fixed description. COD_LOJA in that row is not a
            ' parameter: it is the value of sCodLoja, quoted through SqlTexto.
            PlanoContasDelete = " DELETE  TB_PLANO_CONTAS " &
                                " WHERE  COD_PLANO_CONTAS=@CODPLANOCONTAS "

            ' No line break separates the DELETE from the INSERT; the space after @CODPLANOCONTAS
            ' is what keeps the two statements apart. CAST(GETDATE() AS DATE) stores the day
            ' without the time of deletion.
            PlanoContasDelete = PlanoContasDelete & " INSERT INTO TB_DELETADO( " &
                                " COD_DELETADO, " &
                                " FLG_DELETADO, " &
                                " IDE_SEQFIS, " &
                                " COD_LOJA, " &
                                " DSC_DELETADO, " &
                                " DTA_DELETADO)" &
                                " VALUES ( " &
                                " @CODPLANOCONTAS, " &
                                " 'B', " &
                                "1,'" & SqlTexto(sCodLoja) & "','DELETADO TORLAFEN', " &
                                " CAST(GETDATE() AS DATE)" &
                                ")"

        Catch ex As Exception
            PlanoContasDelete = String.Empty
        End Try
    End Function

    Public Shared Function SetorClienteDelete() As String
        Try
            ' Deletes a client sector by COD_SETOR.
            SetorClienteDelete = "DELETE TB_SETOR " &
                                 "WHERE COD_SETOR=@CODSETOR"

        Catch ex As Exception
            SetorClienteDelete = String.Empty
        End Try
    End Function

    Public Shared Function SituacaoTribDelete() As String
        Try
            ' Deletes a tax situation by COD_SITUACAO. DadosOperacao and Operacao_Fiscal join to
            ' this table with LEFT OUTER JOIN, so rows that pointed at a deleted code come back
            ' with a NULL description.
            SituacaoTribDelete = "DELETE TB_SITUACAO " &
                                 "WHERE COD_SITUACAO=@CODSITUACAO"

        Catch ex As Exception
            SituacaoTribDelete = String.Empty
        End Try
    End Function

    Public Shared Function TipoClienteDelete() As String
        Try
            ' Deletes a client type by its code.
            TipoClienteDelete = "DELETE TB_TIPO_CLIENTE " &
                                "WHERE COD_TIPO_CLIENTE=@CODTIPOCLIENTE"

        Catch ex As Exception
            TipoClienteDelete = String.Empty
        End Try
    End Function



    Public Shared Function TipoDocumentoDelete() As String
        Try
            ' Deletes a document type by its code.
            TipoDocumentoDelete = "DELETE TB_TIPO_DOCUMENTO " &
                                    "WHERE COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO"

        Catch ex As Exception
            TipoDocumentoDelete = String.Empty
        End Try
    End Function
    Public Shared Function TipoFabricanteDelete() As String
        Try
            ' Works on TB_TIPO_FABRICANTE, the same table that TipoFornecedorInsert and
            ' TipoFornecedor use under a different name.
            TipoFabricanteDelete = "DELETE TB_TIPO_FABRICANTE " &
                                    "WHERE COD_TIPO_FABRICANTE=@CODTIPOFABRICANTE"

        Catch ex As Exception
            TipoFabricanteDelete = String.Empty
        End Try
    End Function

    Public Shared Function TipoLivroDelete() As String
        Try
            ' Deletes a book type by its code.
            TipoLivroDelete = "DELETE TB_TIPO_LIVRO " &
                              "WHERE COD_TIPO_LIVRO=@CODTIPOLIVRO"

        Catch ex As Exception
            TipoLivroDelete = String.Empty
        End Try
    End Function

    Public Shared Function TipoReceituarioDelete() As String
        Try
            ' Deletes from TB_RECEITUARIO by code only, even though the insert also stores
            ' COD_LOJA and COD_USUARIO_SISTEMA.
            TipoReceituarioDelete = "DELETE TB_RECEITUARIO " &
                                    "WHERE COD_RECEITUARIO=@CODRECEITUARIO"

        Catch ex As Exception
            TipoReceituarioDelete = String.Empty
        End Try
    End Function

    Public Shared Function TipoProdutoDelete() As String
        Try
            ' Deletes a product type by its code.
            TipoProdutoDelete = "DELETE TB_TIPO_PRODUTO " &
                                "WHERE COD_TIPO_PRODUTO=@CODTIPOPRODUTO"

        Catch ex As Exception
            TipoProdutoDelete = String.Empty
        End Try
    End Function

    Public Shared Function TributosDelete() As String
        Try
            ' Deletes a TB_TRIBUTACAO row by code; descriptions joined from it elsewhere become
            ' NULL for rows that still use the code.
            TributosDelete = "DELETE TB_TRIBUTACAO " &
                             " WHERE  COD_TRIBUTACAO=@CODTRIBUTACAO"

        Catch ex As Exception
            TributosDelete = String.Empty
        End Try
    End Function

    Public Shared Function UnidadeProdutoDelete() As String
        Try
            ' Deletes a unit by COD_UNIDADE.
            UnidadeProdutoDelete = "DELETE TB_UNIDADE " &
                                    "WHERE COD_UNIDADE=@CODUNIDADE"

        Catch ex As Exception
            UnidadeProdutoDelete = String.Empty
        End Try
    End Function

    Public Shared Function UFDelete() As String
        Try
            ' TB_UF uses the state code itself as its key, bound as @UF.
            UFDelete = "DELETE TB_UF " &
                       "WHERE UF=@UF"

        Catch ex As Exception
            UFDelete = String.Empty
        End Try
    End Function

    Public Shared Function ViaAplicacaoInjetavelDelete() As String
        Try
            ' The column is COD_TB_VIA_APLICACAO, while the parameter is named @CODVIAAPLICACAO;
            ' the caller binds under the parameter name.
            ViaAplicacaoInjetavelDelete = "DELETE TB_VIA_APLICACAO " &
                                          "WHERE COD_TB_VIA_APLICACAO=@CODVIAAPLICACAO"

        Catch ex As Exception
            ViaAplicacaoInjetavelDelete = String.Empty
        End Try
    End Function

    'INSERE
    'INSERE
    'INSERE
    'INSERE
    Public Shared Function AcompProdutoInsert() As String
        ' Adds an accompaniment row. DTA_ULT_ALTERACAO comes from the server's GETDATE(), as in
        ' the other inserts, so the caller binds no date. A duplicate key is not checked here;
        ' whatever the table enforces decides the outcome.
        Try
            AcompProdutoInsert = "INSERT INTO TB_ACOMP_PRODUTO (COD_ACOMP_PRODUTO, " &
                                 "DSC_ACOMP_PRODUTO,  FLAG_ACOMP,  COD_GRUPO_PRODUTO, " &
                                 " DTA_ULT_ALTERACAO) " &
                                 "VALUES (@CODACOMPPRODUTO, " &
                                 " @DSCACOMPPRODUTO,  @FLAGACOMP,  @CODGRUPOPRODUTO, " &
                                " GETDATE()) "
        Catch ex As Exception
            AcompProdutoInsert = String.Empty
        End Try
    End Function

    Public Shared Function ApresentaProdutoInsert() As String
        Try
            ' Inserts a presentation under a product group; the group is part of the key used by
            ' the matching delete and update.
            ApresentaProdutoInsert = "INSERT INTO TB_APRESENTACAO " &
                                       "(COD_APRESENTACAO,  DSC_APRESENTACAO, " &
                                       " COD_GRUPO_PRODUTO,  DTA_ULT_ALTERACAO) " &
                                      "VALUES (@CODAPRESENTACAO, " &
                                       " @DSCAPRESENTACAO, " &
                                       " @CODGRUPOPRODUTO,  GETDATE())"

        Catch ex As Exception
            ApresentaProdutoInsert = String.Empty
        End Try
    End Function

    Public Shared Function ArqMagneticaoInsert() As String
        Try
            ' The status column STATUS_ARQUIVO_MAGNETICO is bound from @STATUSMAGNETICO, so the
            ' parameter name is shorter than the column name.
            ArqMagneticaoInsert = "INSERT INTO TB_ARQUIVO_MAGNETICO (COD_ARQUIVO_MAGNETICO, " &
                                  " DSC_ARQUIVO_MAGNETICO, " &
                                  " STATUS_ARQUIVO_MAGNETICO, " &
                                  " DTA_ULT_ALTERACAO, " &
                                  "  COD_LOJA) " &
                                  "VALUES (@CODARQUIVOMAGNETICO, " &
                                  " @DSCARQUIVOMAGNETICO, " &
                                  " @STATUSMAGNETICO, " &
                                  " GETDATE(), " &
                                  " @CODLOJA)"


        Catch ex As Exception
            ArqMagneticaoInsert = String.Empty
        End Try
    End Function

    Public Shared Function Atributo1Insert() As String
        Try
            ' Inserts code and description; the date is taken from the server.
            Atributo1Insert = "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, " &
                              " DSC_ATRIBUTO_1,  DTA_ULT_ALTERACAO) " &
                              "VALUES (@CODATRIBUTO1, " &
                               " @DSCATRIBUTO1, " &
                              " GETDATE())"
        Catch ex As Exception
            Atributo1Insert = String.Empty
        End Try
    End Function

    Public Shared Function Atributo2Insert() As String
        Try
            ' Same shape as Atributo1Insert, for TB_ATRIBUTO_2.
            Atributo2Insert = "INSERT INTO TB_ATRIBUTO_2 (COD_ATRIBUTO_2, " &
                              " DSC_ATRIBUTO_2, " &
                              " DTA_ULT_ALTERACAO) " &
                              "VALUES (@CODATRIBUTO2, " &
                              " @DSCATRIBUTO2,  GETDATE()) "


        Catch ex As Exception
            Atributo2Insert = String.Empty
        End Try
    End Function

    Public Shared Function BalancaInsert() As String
        Try
            ' Stores FLG_PADRAO exactly as bound, without changing the flag on other scales of the
            ' same loja.
            BalancaInsert = "INSERT INTO TB_BALANCA (COD_BALANCA, " & _
                            "DSC_BALANCA, " & _
                            "FLG_PADRAO, " & _
                            "DSC_AUXILIAR, " & _
                            "COD_LOJA, " & _
                            "DTA_ULT_ALTERACAO) " & _
                            "VALUES (@CODBALANCA, " & _
                            "@DSCBALANCA, " & _
                            "@FLGPADRAO, " & _
                            "@DSCAUXILIAR, " & _
                            "@CODLOJA, " & _
                            "GETDATE())"
        Catch ex As Exception
            BalancaInsert = String.Empty
        End Try
    End Function

    Public Shared Function CFOPInsert() As String
        Try
            ' IDE_CFOP is not in the column list, so its value comes from the table's own
            ' definition. The caller reads it back through CFOP before it can delete or update the
            ' row.
            CFOPInsert = " INSERT INTO TB_CFOP (COD_CFOP, " &
                           " DSC_CFOP,  TIP_CFOP,  FLAG_CFOP, DTA_ULT_ALTERACAO)  " &
                           "VALUES " &
                           "(@CODCFOP, " &
                           " @DSCCFOP, " &
                           " @TIPCFOP,  @FLAGCFOP, GETDATE()) "

        Catch ex As Exception
            CFOPInsert = String.Empty
        End Try
    End Function

    Public Shared Function ClassificacaoFiscalInsert() As String
        Try
            ' Inserts only when no classification already has the same description. If one does,
            ' the batch does nothing and raises no error, so a duplicate description is skipped
            ' without notice. The check compares descriptions, not codes.
            ClassificacaoFiscalInsert = " IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = @DSCCLASSIFICACAO) " & vbCrLf &
                                        " BEGIN " & vbCrLf

            ' The INSERT sits between the BEGIN appended above and the END appended next; the
            ' three pieces must stay together or the IF block is unbalanced.
            ClassificacaoFiscalInsert = ClassificacaoFiscalInsert & " INSERT INTO TB_CLASSIFICACAO (" &
                                        " COD_CLASSIFICACAO, " &
                                        " DSC_CLASSIFICACAO, " &
                                        " DTA_ULT_ALTERACAO) " &
                                        " VALUES (" &
                                        " @CODCLASSIFICACAO, " &
                                        " @DSCCLASSIFICACAO, " &
                                        " GETDATE())" & vbCrLf

            ' Closes the IF NOT EXISTS block.
            ClassificacaoFiscalInsert = ClassificacaoFiscalInsert & " END " & vbCrLf

        Catch ex As Exception
            ClassificacaoFiscalInsert = String.Empty
        End Try
    End Function

    Public Shared Function DetalheProdutoInsert() As String
        Try
            ' Inserts a product detail with its status and first observation field.
            DetalheProdutoInsert = "INSERT INTO TB_PRODUTO_DETALHE (COD_DETALHE, " &
                                "DSC_DETALHE,  STATUS_DETALHE, DSC_OBS1, " &
                                " DTA_ULT_ALTERACAO) " &
                                "VALUES (@CODDETALHE, " & _
                                "@DSCDETALHE, " & _
                                " @STATUSDETALHE, @DSCOBS1, " & _
                                " GETDATE()) "
        Catch ex As Exception
            DetalheProdutoInsert = String.Empty
        End Try
    End Function
    Public Shared Function eCommerceInsert() As String
        Try
            ' Inserts an e-commerce configuration for a loja; the line breaks only shape the text.
            eCommerceInsert = " INSERT " & vbCrLf &
                              "    INTO " & vbCrLf &
                              "       TB_ECOMMERCE_CONFIG " & vbCrLf &
                              "          ( " & vbCrLf &
                              "             COD_ECOMMERCE, " & vbCrLf &
                              "             DSC_ECOMMERCE, " & vbCrLf &
                              "             STATUS_ECOMMERCE, " & vbCrLf &
                              "             COD_LOJA, " & vbCrLf &
                              "             DTA_ULT_ALTERACAO " & vbCrLf &
                              "          ) " & vbCrLf &
                              "       VALUES " & vbCrLf &
                              "          ( " & vbCrLf &
                              "             @CODECOMMERCE, " & vbCrLf &
                              "             @DSCECOMMERCE, " & vbCrLf &
                              "             @STATUSECOMMERCE, " & vbCrLf &
                              "             @CODLOJA, " & vbCrLf &
                              "             GETDATE() " & vbCrLf &
                              "          ) " & vbCrLf

        Catch ex As Exception
            eCommerceInsert = String.Empty
        End Try
    End Function

    Public Shared Function EnderecoProdutoInsert() As String
        Try
            ' Inserts a product address; only the code and description are stored.
            EnderecoProdutoInsert = " INSERT INTO TB_ENDERECO_PRODUTO " &
                                    "(COD_ENDERECO_PRODUTO, " &
                                    "DSC_ENDERECO_PRODUTO, " &
                                    "DTA_ULT_ALTERACAO) " &
                                    " VALUES (@CODENDERECOPRODUTO, " &
                                    "@DSCENDERECOPRODUTO, " &
                                    "GETDATE())"

        Catch ex As Exception
            EnderecoProdutoInsert = String.Empty
        End Try
    End Function

    Public Shared Function GavetasInsert() As String
        Try
            ' Inserts a drawer entry.
            GavetasInsert = " INSERT INTO TB_GAVETAS (COD_GAVETAS, " &
                            " DSC_GAVETAS, " &
                            " DTA_ULT_ALTERACAO) " &
                            " VALUES (@CODGAVETAS, " &
                            " @DSCGAVETAS, " &
                            " GETDATE())"
        Catch ex As Exception
            GavetasInsert = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorNFeInsert() As String
        Try
            ' Stores the NF-e entry with a loja, a status and a free description;
            ' GerenciadorNFeUpdate can later change that loja.
            GerenciadorNFeInsert = " INSERT INTO TB_NFE_CAD (COD_NFE, " &
                                   "DSC_NFE,  STATUS_NFE, COD_LOJA, " &
                                   " DSC_DESCRICAO,  DTA_ULT_ALTERACAO)" &
                                   " VALUES (@CODNFE, " &
                                    "@DSCNFE, " &
                                    " @STATUSNFE, @CODLOJA, " &
                                    " @DSCDESCRICAO, " &
                                    " GETDATE())"
        Catch ex As Exception
            GerenciadorNFeInsert = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorTEFInsert() As String
        Try
            ' Same column layout as the NF-e insert, for TB_TEF.
            GerenciadorTEFInsert = " INSERT INTO TB_TEF (COD_TEF, " &
                                   "DSC_TEF,  STATUS_TEF, COD_LOJA, " &
                                   " DSC_DESCRICAO,  DTA_ULT_ALTERACAO)" &
                                   " VALUES (@CODTEF, " &
                                   "@DSCTEF, " &
                                   " @STATUSTEF, @CODLOJA, " &
                                   " @DSCDESCRICAO, " &
                                   " GETDATE())"
        Catch ex As Exception
            GerenciadorTEFInsert = String.Empty
        End Try
    End Function

    Public Shared Function GrupoComissaoInsert() As String
        Try
            ' Inserts a commission group.
            GrupoComissaoInsert = " INSERT INTO TB_GRUPO_COMISSAO (COD_GRUPO_COMISSAO, " &
                                  " DSC_GRUPO_COMISSAO, " &
                                  " DTA_ULT_ALTERACAO) " &
                                  "VALUES (@CODGRUPOCOMISSAO, " &
                                  " @DSCGRUPOCOMISSAO, " &
                                  " GETDATE())"

        Catch ex As Exception
            GrupoComissaoInsert = String.Empty
        End Try
    End Function

    Public Shared Function GrupoClienteInsert() As String
        Try
            ' Inserts a client group into TB_GRUPO.
            GrupoClienteInsert = " INSERT INTO TB_GRUPO (COD_GRUPO, " &
                                 " DSC_GRUPO, DTA_ULT_ALTERACAO) " &
                                 " VALUES (@CODGRUPO, @DSCGRUPO, GETDATE())"

        Catch ex As Exception
            GrupoClienteInsert = String.Empty
        End Try
    End Function

    Public Shared Function GrupoProdutoInsert() As String
        Try
            ' Inserts a product group; the missing space before the parenthesis is harmless in
            ' T-SQL.
            GrupoProdutoInsert = "INSERT INTO TB_GRUPO_PRODUTO" &
                                 "(COD_GRUPO_PRODUTO, " &
                                 " DSC_GRUPO_PRODUTO, " &
                                 " DTA_ULT_ALTERACAO) " &
                                 " VALUES (@CODGRUPOPRODUTO, " &
                                 " @DSCGRUPOPRODUTO, " &
                                 " GETDATE()) "

        Catch ex As Exception
            GrupoProdutoInsert = String.Empty
        End Try
    End Function

    Public Shared Function ICMSEntradaSaidaInsert() As String
        Try
            ' Built in three appends, where the leading spaces of each piece keep names apart.
            ' IDE_INTER_ESTADUAL is not supplied, while the matching delete and update find rows
            ' by it, so the caller must read it back through ICMSEntradaSaida.
            ICMSEntradaSaidaInsert = "INSERT INTO TB_INTER_ESTADUAL (COD_INTER_ESTADUAL, DSC_INTER_ESTADUAL, PER_ALIQUOTA,"
            ICMSEntradaSaidaInsert = ICMSEntradaSaidaInsert & " FLAG_INTER_ESTADUAL, COD_LOJA,  DTA_ULT_ALTERACAO) VALUES (@CODINTERESTADUAL, @DSCINTERESTADUAL, @PERALIQUOTA,"
            ICMSEntradaSaidaInsert = ICMSEntradaSaidaInsert & " @FLAGINTERESTADUAL,  @CODLOJA,  GETDATE()) "
        Catch ex As Exception
            ICMSEntradaSaidaInsert = String.Empty
        End Try

    End Function

    Public Shared Function ImpressorasChequeInsert() As String
        Try
            ' Inserts a cheque printer with complement and auxiliary descriptions for one loja.
            ImpressorasChequeInsert = "INSERT INTO TB_IMPRESSORAS_CHEQUE (COD_IMPRESSORAS_CHEQUE, " & _
                                         " DSC_IMPRESSORAS_CHEQUE, " & _
                                         " DSC_COMPLEMENTO, " & _
                                         " DSC_AUXILIAR, " & _
                                         " COD_LOJA, " & _
                                         " DTA_ULT_ALTERACAO) VALUES (@CODIMPRESSORASCHEQUE, " & _
                                         " @DSCIMPRESSORASCHEQUE, " & _
                                         " @DSCCOMPLEMENTO, " & _
                                         " @DSCAUXILIAR, " & _
                                         " @CODLOJA, " & _
                                         " GETDATE()) "
        Catch ex As Exception
            ImpressorasChequeInsert = String.Empty
        End Try
    End Function

    Public Shared Function ImpressorasFiscalInsert() As String
        Try
            ' Same layout as the cheque printer insert, for TB_IMPRESSORAS_FISCAL.
            ImpressorasFiscalInsert = "INSERT INTO TB_IMPRESSORAS_FISCAL (COD_IMPRESSORAS_FISCAL, " & _
                                         " DSC_IMPRESSORAS_FISCAL, " & _
                                         " DSC_COMPLEMENTO, " & _
                                         " DSC_AUXILIAR, " & _
                                         " COD_LOJA, " & _
                                         " DTA_ULT_ALTERACAO) VALUES (@CODIMPRESSORASFISCAL, " & _
                                         " @DSCIMPRESSORASFISCAL, " & _
                                         " @DSCCOMPLEMENTO, " & _
                                         " @DSCAUXILIAR, " & _
                                         " @CODLOJA, " & _
                                         " GETDATE()) "
        Catch ex As Exception
            ImpressorasFiscalInsert = String.Empty
        End Try
    End Function

    Public Shared Function LinhaProdutoInsert() As String
        Try
            ' PER_DESCONTO is not inserted here; only LinhaProdutoUpdate sets it, and SelectLinha
            ' reads it through ISNULL(PER_DESCONTO,0).
            LinhaProdutoInsert = "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, " &
                                 " DSC_LINHA_PRODUTO, " &
                                 " FLAG_DESCONTO, " &
                                 " DTA_ULT_ALTERACAO) " &
                                 "VALUES (@CODLINHAPRODUTO, " &
                                 " @DSCLINHAPRODUTO, " &
                                 " @FLAGDESCONTO, " &
                                 " GETDATE()) "
        Catch ex As Exception
            LinhaProdutoInsert = String.Empty
        End Try
    End Function

    Public Shared Function MilhagemPremioInsert() As String
        Try
            ' Stores the prize with its mileage quantity QTD_MILHAGEM_PREMIO.
            MilhagemPremioInsert = "INSERT INTO TB_MILHAGEM_PREMIO (COD_MILHAGEM_PREMIO, " &
                                    " DSC_MILHAGEM_PREMIO, " &
                                    " QTD_MILHAGEM_PREMIO, " &
                                    " DTA_ULT_ALTERACAO) " &
                                    "VALUES (@CODMILHAGEMPREMIO, " &
                                    " @DSCMILHAGEMPREMIO, " &
                                    " @QTDMILHAGEMPREMIO, " &
                                    " GETDATE()) "
        Catch ex As Exception
            MilhagemPremioInsert = String.Empty
        End Try
    End Function

    Public Shared Function MotivoEstornoInsert() As String
        Try
            ' Inserts a reversal reason.
            MotivoEstornoInsert = "INSERT INTO TB_MOTIVO_ESTORNO (COD_MOTIVO_ESTORNO, " &
                                  " DSC_MOTIVO_ESTORNO, " &
                                  " DTA_ULT_ALTERACAO) " &
                                  "VALUES (@CODMOTIVOESTORNO, " &
                                  " @DSCMOTIVOESTORNO, " &
                                  " GETDATE())"
        Catch ex As Exception
            MotivoEstornoInsert = String.Empty
        End Try
    End Function

    Public Shared Function MvaInsert() As String
        ' Insert-or-update keyed on COD_MVA alone. An existing code has its description, both
        ' percentages and COD_LOJA overwritten, even when the row was stored under a different
        ' loja. There is no Try, so errors reach the caller.
        MvaInsert = " IF Not EXISTS(SELECT COD_MVA FROM TB_MVA WHERE COD_MVA = @CODMVA) " & vbCrLf &
                    " BEGIN " & vbCrLf


        MvaInsert = MvaInsert & " INSERT INTO TB_MVA( " & vbCrLf &
                                      " COD_MVA, " & vbCrLf &
                                      " DSC_MVA, " & vbCrLf &
                                      " PER_ESTADUAL, " & vbCrLf &
                                      " PER_INTER_ESTADUAL, " & vbCrLf &
                                      " COD_LOJA, " & vbCrLf &
                                      " DTA_ULT_ALTERACAO) " & vbCrLf &
                                      " VALUES( " & vbCrLf &
                                      " @CODMVA, " & vbCrLf &
                                      " @DSCMVA, " & vbCrLf &
                                      " @PERESTADUAL, " & vbCrLf &
                                      " @PERINTERESTADUAL, " & vbCrLf &
                                      " @CODLOJA, " & vbCrLf &
                                      " GETDATE()) " & vbCrLf

        ' Closes the insert branch and opens the ELSE branch, which runs when the code already
        ' exists.
        MvaInsert = MvaInsert & " END " & vbCrLf &
                                 " ELSE " & vbCrLf &
                                 " BEGIN " & vbCrLf

        MvaInsert = MvaInsert & " UPDATE TB_MVA SET " & vbCrLf &
                                " DSC_MVA = @DSCMVA, " & vbCrLf &
                                " PER_ESTADUAL = @PERESTADUAL, " & vbCrLf &
                                " PER_INTER_ESTADUAL = @PERINTERESTADUAL, " & vbCrLf &
                                " COD_LOJA = @CODLOJA " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " COD_MVA = @CODMVA " & vbCrLf

        ' Closes the ELSE block; the batch then holds exactly one IF/ELSE.
        MvaInsert = MvaInsert & " END " & vbCrLf

    End Function

    Public Shared Function OcorrenciaEstoqueInsert() As String
        Try
            ' TIP_OCORRENCIA_ESTOQUE is part of the key used by the matching delete and update, so
            ' it has to be bound here.
            OcorrenciaEstoqueInsert = " INSERT INTO TB_OCORRENCIA_ESTOQUE" &
                                        "(COD_OCORRENCIA_ESTOQUE, " &
                                        "DSC_OCORRENCIA_ESTOQUE, " &
                                        "TIP_OCORRENCIA_ESTOQUE, " &
                                        " FLAG_OPERACAO, " &
                                        " FLAG_PSICO, " &
                                        " DTA_ULT_ALTERACAO) " &
                                        " VALUES (@CODOCORRENCIAESTOQUE, " &
                                        " @DSCOCORRENCIAESTOQUE, " &
                                        " @TIPOCORRENCIAESTOQUE, " &
                                        " @FLAGOPERACAO, " &
                                        " @FLAGPSICO, " &
                                        " GETDATE()) "
        Catch ex As Exception
            OcorrenciaEstoqueInsert = String.Empty
        End Try
    End Function

    Public Shared Function PBMInsert() As String
        Try
            ' Inserts a PBM with its status.
            PBMInsert = " INSERT INTO TB_PBM(COD_PBM, " &
                        "DSC_PBM, STATUS_PBM, " &
                        " DTA_ULT_ALTERACAO) " &
                        " VALUES (@CODPBM, " &
                         " @DSCPBM, " &
                        " @STATUSPBM, " &
                        " GETDATE()) "
        Catch ex As Exception
            PBMInsert = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Insert-or-update for one IDE_CFOP and loja, with every value spliced in as a literal rather
    ''' than bound. For example, iIDE_CFOP 12 with an existing row for that loja runs only the
    ''' UPDATE and rewrites all six account columns and the date. SqlTexto turns Nothing arguments
    ''' into empty literals.
    ''' </summary>
    Public Shared Function PlanoContabeisInsert(iIDE_CFOP As Integer, sCOD_LOJA As String, sCOD_CONTA As String, sCOD_TIPO_CONTA As String, sNRO_CONTA_ANALITICA As String,
                                                sCOD_CONTA_ANALITICA As String, sDSC_CONTA_ANALITICA As String, sCOD_CONTA_CORRELACIONADA As String) As String
        PlanoContabeisInsert = " IF NOT EXISTS (SELECT COD_LOJA FROM TB_PLANO_CONTABEIS WHERE IDE_CFOP = '" & iIDE_CFOP & "' AND COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "')" & vbCrLf &
                                " BEGIN" & vbCrLf &
                                " INSERT INTO TB_PLANO_CONTABEIS(" & vbCrLf &
                                " IDE_CFOP," & vbCrLf &
                                " COD_LOJA," & vbCrLf &
                                " COD_CONTA," & vbCrLf &
                                " COD_TIPO_CONTA," & vbCrLf &
                                " NRO_CONTA_ANALITICA," & vbCrLf &
                                " COD_CONTA_ANALITICA," & vbCrLf &
                                " DSC_CONTA_ANALITICA," & vbCrLf &
                                " COD_CONTA_CORRELACIONADA," & vbCrLf &
                                " DTA_ULT_ALTERACAO) " & vbCrLf &
                                " VALUES(" & vbCrLf &
                                " '" & iIDE_CFOP & "'," & vbCrLf &
                                " '" & SqlTexto(sCOD_LOJA) & "'," & vbCrLf &
                                " '" & SqlTexto(sCOD_CONTA) & "'," & vbCrLf &
                                " '" & SqlTexto(sCOD_TIPO_CONTA) & "'," & vbCrLf &
                                " '" & SqlTexto(sNRO_CONTA_ANALITICA) & "'," & vbCrLf &
                                " '" & SqlTexto(sCOD_CONTA_ANALITICA) & "'," & vbCrLf &
                                " '" & SqlTexto(sDSC_CONTA_ANALITICA) & "'," & vbCrLf &
                                " '" & SqlTexto(sCOD_CONTA_CORRELACIONADA) & "'," & vbCrLf &
                                " GETDATE())" & vbCrLf &
                                " END" & vbCrLf &
                                " ELSE" & vbCrLf &
                                " BEGIN" & vbCrLf &
                                " UPDATE TB_PLANO_CONTABEIS SET" & vbCrLf &
                                " COD_CONTA = '" & SqlTexto(sCOD_CONTA) & "'," & vbCrLf &
                                " COD_TIPO_CONTA = '" & SqlTexto(sCOD_TIPO_CONTA) & "'," & vbCrLf &
                                " NRO_CONTA_ANALITICA = '" & SqlTexto(sNRO_CONTA_ANALITICA) & "'," & vbCrLf &
                                " COD_CONTA_ANALITICA = '" & SqlTexto(sCOD_CONTA_ANALITICA) & "'," & vbCrLf &
                                " DSC_CONTA_ANALITICA = '" & SqlTexto(sDSC_CONTA_ANALITICA) & "'," & vbCrLf &
                                " COD_CONTA_CORRELACIONADA = '" & SqlTexto(sCOD_CONTA_CORRELACIONADA) & "'," & vbCrLf &
                                " DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                                " WHERE " & vbCrLf &
                                " IDE_CFOP = '" & iIDE_CFOP & "' AND " & vbCrLf &
                                " COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "'" & vbCrLf &
                                " END" & vbCrLf
    End Function
    Public Shared Function PlanoContasInsert() As String
        Try
            ' Inserts an account; the matching delete also writes a TB_DELETADO row.
            PlanoContasInsert = " INSERT INTO TB_PLANO_CONTAS" &
                                "(COD_PLANO_CONTAS, " &
                                "DSC_PLANO_CONTAS, " &
                                "DSC_COMPLEMENTO, " &
                                " DSC_AUXILIAR, " &
                                " DTA_ULT_ALTERACAO) " &
                                " VALUES (@CODPLANOCONTAS, " &
                                " @DSCPLANOCONTAS, " &
                                " @DSCCOMPLEMENTO, " &
                                " @DSCAUXILIAR, " &
                                " GETDATE()) "
        Catch ex As Exception
            PlanoContasInsert = String.Empty
        End Try

    End Function

    Public Shared Function ReplicaOper() As String
        ReplicaOper = "DECLARE @FLGPRINC VARCHAR(1) " & vbCrLf
        ' When @FLAGPRINCIPAL is 'S', every existing row of the loja and classification is set to
        ' 'N' and stamped before the insert. This reset runs even when the INSERT below is then
        ' skipped because the row already exists. Any other value of @FLAGPRINCIPAL stores 'N'.
        ReplicaOper = ReplicaOper & " IF (@FLAGPRINCIPAL = 'S') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      vbTab & vbTab & "SELECT @FLGPRINC = 'S'  " & vbCrLf &
                      "    UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf &
                      "           FLG_PRINCIPAL = 'N', " & vbCrLf &
                      "           DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                      "           WHERE " & vbCrLf &
                      "           COD_LOJA = @CODLOJA AND " & vbCrLf &
                      "           COD_CLASSIFICACAO = @CODCLASSIFICACAO " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN" & vbTab & " " & vbCrLf &
                      vbTab & " SELECT @FLGPRINC = 'N' " & vbCrLf &
                      " END " & vbCrLf

        ' The existence test uses the ...ANT parameters, which are separate from the @FLAG...
        ' values inserted below. The caller binds both sets: when they differ, the test looks for
        ' the old key while the row is written with the new one.
        ReplicaOper = ReplicaOper & " IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL WHERE " & vbCrLf &
                                     " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf &
                                     " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT AND " & vbCrLf &
                                     " FLG_OPERACAO = @FLAGOPERACAOANT AND " & vbCrLf &
                                     " FLG_ESTADO = @FLAGESTADOANT AND " & vbCrLf &
                                     " FLG_CGCPF = @FLAGCGCPFANT AND " & vbCrLf &
                                     " COD_LOJA = @CODLOJA ) " & vbCrLf &
                                     " BEGIN " & vbCrLf

        ' The 22 columns here pair by position with the 22 values in the VALUES list that follows.
        ' COD_MVA receives @IDEMVA and FLG_PRINCIPAL receives the local @FLGPRINC, not a bound
        ' flag.
        ReplicaOper = ReplicaOper & " INSERT INTO TB_OPERACAO_FISCAL( " & vbCrLf &
                                                    " COD_CLASSIFICACAO," & vbCrLf &
                                                    " COD_TRIBUTACAO," & vbCrLf &
                                                    " PER_TRIBUTACAO," & vbCrLf &
                                                    " COD_SITUACAO," & vbCrLf &
                                                    " PER_SITUACAO," & vbCrLf &
                                                    " FLG_TIPO_OPERACAO," & vbCrLf &
                                                    " FLG_OPERACAO," & vbCrLf &
                                                    " COD_ORIGEM," & vbCrLf &
                                                    " COD_MVA," & vbCrLf &
                                                    " FLG_CGCPF," & vbCrLf &
                                                    " VLR_IPI," & vbCrLf &
                                                    " DSC_OPERACAO," & vbCrLf &
                                                    " FLG_DEFAULT," & vbCrLf &
                                                    " FLG_PRINCIPAL," & vbCrLf &
                                                    " FLG_ESTADO," & vbCrLf &
                                                    " COD_PIS," & vbCrLf &
                                                    " COD_COFINS," & vbCrLf &
                                                    " FLG_PIS," & vbCrLf &
                                                    " FLG_COFINS," & vbCrLf &
                                                    " COD_LOJA," & vbCrLf &
                                                    " IDE_CFOP," & vbCrLf &
                                                    " DTA_ULT_ALTERACAO"

        ' Keep this order in step with the column list; inserting or removing an entry in only one
        ' of the two shifts every later value into the wrong column.
        ReplicaOper = ReplicaOper & ")" & vbCrLf &
                                    " VALUES( " & vbCrLf &
                                    " @CODCLASSIFICACAO," & vbCrLf &
                                    " @CODTRIBUTACAO," & vbCrLf &
                                    " @PERTRIBUTACAO," & vbCrLf &
                                    " @CODSITUACAO," & vbCrLf &
                                    " @PERSITUACAO," & vbCrLf &
                                    " @FLAGTIPOOPERACAO," & vbCrLf &
                                    " @FLAGOPERACAO," & vbCrLf &
                                    " @CODORIGEM," & vbCrLf &
                                    " @IDEMVA," & vbCrLf &
                                    " @FLAGCGCPF," & vbCrLf &
                                    " @VLRIPI," & vbCrLf &
                                    " @DSCOPERACAO," & vbCrLf &
                                    " @FLAGDEFAULT," & vbCrLf &
                                    " @FLGPRINC," & vbCrLf &
                                    " @FLAGESTADO," & vbCrLf &
                                    " @CODPIS," & vbCrLf &
                                    " @CODCOFINS," & vbCrLf &
                                    " @FLGPIS," & vbCrLf &
                                    " @FLGCOFINS," & vbCrLf &
                                    " @CODLOJA," & vbCrLf &
                                    " @IDECFOP," & vbCrLf &
                                    " GETDATE()"

        ' Closes the VALUES list; the END that follows closes the IF NOT EXISTS block.
        ReplicaOper = ReplicaOper & " )" & vbCrLf
        ReplicaOper = ReplicaOper & " END " & vbCrLf
    End Function

    Public Shared Function SetorClientesInsert() As String
        Try
            ' Inserts a client sector.
            SetorClientesInsert = " INSERT INTO TB_SETOR " &
                                         "(COD_SETOR, " &
                                         " DSC_SETOR, " &
                                         " DTA_ULT_ALTERACAO) " &
                                         " VALUES (@CODSETOR, " &
                                         " @DSCSETOR, " &
                                         " GETDATE()) "
        Catch ex As Exception
            SetorClientesInsert = String.Empty
        End Try
    End Function

    Public Shared Function SituacaoTributariaInsert() As String
        Try
            ' Inserts a tax situation.
            SituacaoTributariaInsert = " INSERT INTO TB_SITUACAO " &
                                        "(COD_SITUACAO, " &
                                        " DSC_SITUACAO, " &
                                        " DTA_ULT_ALTERACAO) " &
                                        " VALUES (@CODSITUACAO, " &
                                        " @DSCSITUACAO, " &
                                        " GETDATE()) "

        Catch ex As Exception
            SituacaoTributariaInsert = String.Empty
        End Try
    End Function

    Public Shared Function TributosInsert() As String
        Try
            ' Inserts a TB_TRIBUTACAO row.
            TributosInsert = " INSERT INTO TB_TRIBUTACAO " &
                             "(COD_TRIBUTACAO, " &
                             " DSC_TRIBUTACAO, " &
                             "DTA_ULT_ALTERACAO) " &
                             " VALUES " &
                             " (@CODTRIBUTACAO, " &
                             " @DSCTRIBUTACAO, " &
                             " GETDATE()) "
        Catch ex As Exception
            TributosInsert = String.Empty
        End Try
    End Function

    Public Shared Function TipoClienteInsert() As String
        Try
            ' Inserts a client type.
            TipoClienteInsert = "INSERT INTO TB_TIPO_CLIENTE (COD_TIPO_CLIENTE, " &
                                "DSC_TIPO_CLIENTE, " &
                                " DTA_ULT_ALTERACAO) " &
                                " VALUES (@CODTIPOCLIENTE, " &
                                "@DSCTIPOCLIENTE, " &
                                " GETDATE()) "
        Catch ex As Exception
            TipoClienteInsert = String.Empty
        End Try
    End Function

    Public Shared Function TipoDocumentoInsert() As String
        Try
            ' Inserts a document type.
            TipoDocumentoInsert = "INSERT INTO TB_TIPO_DOCUMENTO (COD_TIPO_DOCUMENTO, " &
                                "DSC_TIPO_DOCUMENTO, " &
                                " DTA_ULT_ALTERACAO) " &
                                " VALUES (@CODTIPODOCUMENTO, " &
                                "@DSCTIPODOCUMENTO, " &
                                " GETDATE()) "
        Catch ex As Exception
            TipoDocumentoInsert = String.Empty
        End Try
    End Function

    Public Shared Function TipoFornecedorInsert() As String
        Try
            ' Writes to TB_TIPO_FABRICANTE, the same table handled by TipoFabricanteDelete and
            ' TipoFabricanteUpdate.
            TipoFornecedorInsert = " INSERT INTO TB_TIPO_FABRICANTE (COD_TIPO_FABRICANTE, " &
                                   "DSC_TIPO_FABRICANTE, " &
                                   " DTA_ULT_ALTERACAO) " &
                                   " VALUES (@CODTIPOFABRICANTE, " &
                                   "@DSCTIPOFABRICANTE, " &
                                   "GETDATE()) "
        Catch ex As Exception
            TipoFornecedorInsert = String.Empty
        End Try
    End Function

    Public Shared Function TipoLivroInsert() As String
        Try
            ' Inserts a book type.
            TipoLivroInsert = " INSERT INTO TB_TIPO_LIVRO (COD_TIPO_LIVRO, " &
                              "DSC_TIPO_LIVRO, " &
                              " DTA_ULT_ALTERACAO) " &
                              " VALUES (@CODTIPOLIVRO, " &
                              "@DSCTIPOLIVRO, " &
                              "GETDATE()) "
        Catch ex As Exception
            TipoLivroInsert = String.Empty
        End Try
    End Function

    Public Shared Function TipoReceituarioInsert() As String
        Try
            ' Besides the code and description, this insert stores COD_LOJA and
            ' COD_USUARIO_SISTEMA, which the caller binds.
            TipoReceituarioInsert = " INSERT INTO TB_RECEITUARIO (COD_RECEITUARIO, " &
                                    "DSC_RECEITUARIO, " &
                                    " COD_LOJA, " &
                                    " COD_USUARIO_SISTEMA, " &
                                    " DTA_ULT_ALTERACAO) " &
                                    " VALUES (@CODRECEITUARIO, " &
                                    "@DSCRECEITUARIO, " &
                                    "@CODLOJA, " &
                                    "@CODUSUARIOSISTEMA, " &
                                    "GETDATE()) "
        Catch ex As Exception
            TipoReceituarioInsert = String.Empty
        End Try
    End Function

    Public Shared Function TipoProdutoInsert() As String
        Try
            ' Inserts a product type.
            TipoProdutoInsert = " INSERT INTO TB_TIPO_PRODUTO (COD_TIPO_PRODUTO, " &
                                "DSC_TIPO_PRODUTO, " &
                                " DTA_ULT_ALTERACAO) " &
                                " VALUES (@CODTIPOPRODUTO, " &
                                "@DSCTIPOPRODUTO, " &
                                "GETDATE()) "
        Catch ex As Exception
            TipoProdutoInsert = String.Empty
        End Try
    End Function

    Public Shared Function UnidadeProdutoInsert() As String
        Try
            ' Inserts a unit.
            UnidadeProdutoInsert = " INSERT INTO TB_UNIDADE (COD_UNIDADE, " &
                                   " DSC_UNIDADE, " &
                                   " DTA_ULT_ALTERACAO) " &
                                   " VALUES (@CODUNIDADE, " &
                                    " @DSCUNIDADE, " &
                                   " GETDATE()) "
        Catch ex As Exception
            UnidadeProdutoInsert = String.Empty
        End Try
    End Function

    Public Shared Function UFInsert() As String
        Try
            ' Inserts a state row keyed by UF.
            UFInsert = "INSERT INTO TB_UF (UF, " &
                        " DSC_UF, " &
                        " DTA_ULT_ALTERACAO) " &
                        " VALUES (@UF, @DSCUF, GETDATE())"

        Catch ex As Exception
            UFInsert = String.Empty
        End Try
    End Function

    Public Shared Function ViaAplicacaoInsert() As String
        Try
            ' The parameters @CODVIAAPLICACAO and @DSCVIAAPLICACAO fill the COD_TB_ and DSC_TB_
            ' columns.
            ViaAplicacaoInsert = "INSERT INTO TB_VIA_APLICACAO " &
                            "(COD_TB_VIA_APLICACAO, " &
                            " DSC_TB_VIA_APLICACAO, " &
                            " DTA_ULT_ALTERACAO) " &
                            " VALUES (@CODVIAAPLICACAO, " &
                            "@DSCVIAAPLICACAO, " &
                            "GETDATE())"
        Catch ex As Exception
            ViaAplicacaoInsert = String.Empty
        End Try
    End Function


    'SELECT
    'SELECT
    'SELECT
    'SELECT
    Public Shared Function AcompProduto(sAcompa As String) As String
        ' Lists accompaniments, optionally filtered by a search text. This is the filter pattern
        ' used by most lookups below: an exact match on the code OR a description starting with
        ' the text. For example, "AB" returns code AB plus every description beginning with AB.
        Try
            AcompProduto = " SELECT " &
                           " COD_ACOMP_PRODUTO, " &
                           " DSC_ACOMP_PRODUTO, " &
                           " FLAG_ACOMP, " &
                           " COD_GRUPO_PRODUTO " &
                           " FROM TB_ACOMP_PRODUTO " & vbCrLf

            ' VB's <> treats Nothing as equal to String.Empty, so both Nothing and "" skip the
            ' WHERE clause and return the whole table.
            If sAcompa <> String.Empty Then
                AcompProduto = AcompProduto & " WHERE COD_ACOMP_PRODUTO='" & SqlTexto(sAcompa) & "' OR" & vbCrLf &
                "  DSC_ACOMP_PRODUTO LIKE '" & SqlTexto(sAcompa) & "%'"
            End If

            ' ORDER BY is appended after the optional WHERE, so the sort applies in both cases.
            AcompProduto = AcompProduto & " ORDER BY DSC_ACOMP_PRODUTO"

        Catch ex As Exception
            AcompProduto = String.Empty
        End Try
    End Function

    Public Shared Function ApresentacaoProduto(sApresenta As String) As String
        Try
            ' Same filter pattern as AcompProduto; this one also returns the group and the date.
            ApresentacaoProduto = " SELECT  COD_APRESENTACAO, " &
                                  " DSC_APRESENTACAO, " &
                                  " COD_GRUPO_PRODUTO, " &
                                  " DTA_ULT_ALTERACAO " &
                                  " FROM TB_APRESENTACAO "


            If sApresenta <> String.Empty Then
                ApresentacaoProduto = ApresentacaoProduto & " WHERE COD_APRESENTACAO='" & SqlTexto(sApresenta) & "' OR" & vbCrLf &
                "  DSC_APRESENTACAO LIKE '" & SqlTexto(sApresenta) & "%'"
            End If

            ApresentacaoProduto = ApresentacaoProduto & " ORDER BY DSC_APRESENTACAO"
        Catch ex As Exception
            ApresentacaoProduto = String.Empty
        End Try
    End Function

    Public Shared Function ArquivoMagnetico() As String
        Try
            ' Lists magnetic-file rows of every loja; ArquivoMagneticoLoja is the loja-restricted
            ' form.
            ArquivoMagnetico = " SELECT  COD_ARQUIVO_MAGNETICO, " &
                                " DSC_ARQUIVO_MAGNETICO, " &
                                " STATUS_ARQUIVO_MAGNETICO, " &
                                " COD_LOJA, " &
                                " DTA_ULT_ALTERACAO " &
                                " FROM TB_ARQUIVO_MAGNETICO " &
                                " ORDER BY DSC_ARQUIVO_MAGNETICO"
        Catch ex As Exception
            ArquivoMagnetico = String.Empty
        End Try
    End Function

    Public Shared Function ArquivoMagneticoLoja(sArquivo As String) As String
        Try
            ' Always restricted to @CODLOJA, and the optional filter is added with AND.
            ArquivoMagneticoLoja = " SELECT  COD_ARQUIVO_MAGNETICO, " &
                                   " DSC_ARQUIVO_MAGNETICO, " &
                                   " STATUS_ARQUIVO_MAGNETICO, " &
                                   " COD_LOJA, " &
                                   " DTA_ULT_ALTERACAO " &
                                   " FROM TB_ARQUIVO_MAGNETICO " &
                                   " WHERE  COD_LOJA = @CODLOJA " & vbCrLf

            If sArquivo <> String.Empty Then
                ' The parentheses keep the OR inside the loja condition. Without them, a
                ' description match from another loja would also be returned.
                ArquivoMagneticoLoja = ArquivoMagneticoLoja & "AND (COD_ARQUIVO_MAGNETICO='" & SqlTexto(sArquivo) & "' OR" & vbCrLf &
                                      "DSC_ARQUIVO_MAGNETICO LIKE '" & SqlTexto(sArquivo) & "%')"
            End If

            ArquivoMagneticoLoja = ArquivoMagneticoLoja & " ORDER BY DSC_ARQUIVO_MAGNETICO"
        Catch ex As Exception
            ArquivoMagneticoLoja = String.Empty
        End Try
    End Function

    Public Shared Function Atributo1(sAtrib1 As String) As String
        Try
            ' Lookup of attribute 1 by exact code or description prefix.
            Atributo1 = " SELECT  COD_ATRIBUTO_1, " &
                       " DSC_ATRIBUTO_1 " &
                       " FROM TB_ATRIBUTO_1 " & vbCrLf

            If sAtrib1 <> String.Empty Then
                Atributo1 = Atributo1 & " WHERE COD_ATRIBUTO_1='" & SqlTexto(sAtrib1) & "' OR" & vbCrLf &
                "  DSC_ATRIBUTO_1 LIKE '" & SqlTexto(sAtrib1) & "%'"
            End If

            Atributo1 = Atributo1 & " ORDER BY DSC_ATRIBUTO_1 "
        Catch ex As Exception
            Atributo1 = String.Empty
        End Try
    End Function

    Public Shared Function Atributo2(sAtrib2 As String) As String
        Try
            ' The WHERE begins on a new line after the vbCrLf, so no leading space is needed.
            Atributo2 = " SELECT  COD_ATRIBUTO_2, " &
                        " DSC_ATRIBUTO_2 " &
                        " FROM TB_ATRIBUTO_2 " & vbCrLf

            If sAtrib2 <> String.Empty Then
                Atributo2 = Atributo2 & "WHERE COD_ATRIBUTO_2='" & SqlTexto(sAtrib2) & "' OR" & vbCrLf &
                "DSC_ATRIBUTO_2 LIKE '" & SqlTexto(sAtrib2) & "%'"
            End If

            Atributo2 = Atributo2 & " ORDER BY DSC_ATRIBUTO_2 "
        Catch ex As Exception
            Atributo2 = String.Empty
        End Try
    End Function

    Public Shared Function Balanca(sTipo As String) As String
        Try
            ' Scales of the bound loja, with the same optional code-or-prefix filter.
            Balanca = "SELECT COD_BALANCA, " & _
                      "DSC_BALANCA, " & _
                      "FLG_PADRAO, " & _
                      "DSC_AUXILIAR, " & _
                      "COD_LOJA, " & _
                      "DTA_ULT_ALTERACAO " & _
                      "FROM TB_BALANCA " & _
                      "WHERE COD_LOJA = @CODLOJA "

            ' Uses IsNullOrEmpty, which gives the same result as the <> String.Empty tests
            ' elsewhere.
            If Not String.IsNullOrEmpty(sTipo) Then
                Balanca = Balanca & "AND (COD_BALANCA = '" & SqlTexto(sTipo) & "' " & _
                      "OR DSC_BALANCA LIKE '" & SqlTexto(sTipo) & "%')"
            End If

            Balanca = Balanca & " ORDER BY DSC_BALANCA"

        Catch ex As Exception
            Balanca = String.Empty
        End Try
    End Function

    Public Shared Function CFOP(sCfop As String) As String
        Try
            ' Returns IDE_CFOP alongside the code, which is what CFOPDelete and CFOPUpdate need.
            ' The optional filter is an exact code match only, with no description prefix.
            CFOP = " SELECT  COD_CFOP, " &
                           " DSC_CFOP, " &
                           " TIP_CFOP, " &
                           " FLAG_CFOP, " &
                           " IDE_CFOP " &
                           " FROM TB_CFOP " & vbCrLf

            If sCfop <> String.Empty Then
                CFOP = CFOP & "WHERE COD_CFOP='" & SqlTexto(sCfop) & "'"
            End If

            CFOP = CFOP & "ORDER BY COD_CFOP "

        Catch ex As Exception
            CFOP = String.Empty
        End Try
    End Function


    Public Shared Function ClassificacaoFiscal() As String
        Try
            ' Unfiltered list of every classification, sorted by description.
            ClassificacaoFiscal = " SELECT  COD_CLASSIFICACAO, " &
                                  " DSC_CLASSIFICACAO, " &
                                  " DTA_ULT_ALTERACAO " &
                                  " FROM TB_CLASSIFICACAO " &
                                  " ORDER BY DSC_CLASSIFICACAO"

        Catch ex As Exception
            ClassificacaoFiscal = String.Empty
        End Try
    End Function

    Public Shared Function ClasProd(ByVal scodClas As String, ByVal sCodLoja As String) As String
        ' Returns the classifications, other than scodClas, that at least one product in
        ' TB_PRODUTO_BASICO uses and that have no TB_OPERACAO_FISCAL row for this loja and the
        ' four bound flags. For example, a classification with products but no operation for the
        ' given flags is listed, while one that has no products, or already has the operation, is
        ' not. Codes and loja are literals; the flags are parameters.
        ClasProd = " SELECT " & vbCrLf &
                   " COD_CLASSIFICACAO " & vbCrLf &
                   " FROM TB_CLASSIFICACAO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " cod_classificacao <> '" & SqlTexto(scodClas) & "' AND " & vbCrLf &
                   " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_PRODUTO_BASICO " &
                   " WHERE " &
                   " COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO) IS NOT NULL AND " & vbCrLf &
                   " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " &
                   " WHERE " &
                   " COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO AND " &
                   " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " &
                   " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO AND " &
                   " FLG_CGCPF = @FLAGCGCPF AND " &
                   " FLG_ESTADO = @FLAGESTADO AND " &
                   " FLG_OPERACAO = @FLAGOPERACAO) IS NULL " & vbCrLf

    End Function

    Public Shared Function ConsultaChequeLoja(sCheque As String) As String
        Try
            ' Same loja-scoped, parenthesised filter as ArquivoMagneticoLoja.
            ConsultaChequeLoja = " SELECT  COD_CONSULTA_CHEQUE, " &
                                 " DSC_CONSULTA_CHEQUE, " &
                                 " STATUS_CONSULTA_CHEQUE, " &
                                 " COD_LOJA, " &
                                 " DTA_ULT_ALTERACAO " &
                                 " FROM TB_CONSULTA_CHEQUE " &
                                 " WHERE  COD_LOJA = @CODLOJA " & vbCrLf

            If sCheque <> String.Empty Then
                ConsultaChequeLoja = ConsultaChequeLoja & " And " &
                                     "(COD_CONSULTA_CHEQUE='" & SqlTexto(sCheque) & "'   OR " &
                                     "DSC_CONSULTA_CHEQUE LIKE '" & SqlTexto(sCheque) & "%')"
            End If

            ConsultaChequeLoja = ConsultaChequeLoja & " ORDER BY DSC_CONSULTA_CHEQUE"
        Catch ex As Exception
            ConsultaChequeLoja = String.Empty
        End Try
    End Function

    Public Shared Function DadosOperacao(ByVal bProd As Boolean) As String
        ' Lists operation data for a loja, a classification and four flags. The LEFT OUTER JOINs
        ' keep rows whose product, situation, taxation or CFOP has no match, with NULL
        ' descriptions. The ISNULL wrappers turn missing percentages into 0 and a missing
        ' FLG_DESONERADO into ''.
        DadosOperacao = " SELECT " & vbCrLf &
                        " DP.COD_CLASSIFICACAO, " & vbCrLf &
                        " DP.COD_SITUACAO, " & vbCrLf &
                        " DP.COD_TRIBUTACAO, " & vbCrLf &
                        " ISNULL(DP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf &
                        " DP.FLG_OPERACAO, " & vbCrLf &
                        " DP.FLG_TIPO_OPERACAO, " & vbCrLf &
                        " DP.FLG_ESTADO, " & vbCrLf &
                        " DP.FLG_CGCPF, " & vbCrLf &
                        " DP.COD_LOJA, " & vbCrLf &
                        " DP.COD_PRODUTO, " & vbCrLf &
                        " ISNULL(DP.PER_DESONERADO,0) AS PER_DESONERADO, " & vbCrLf &
                        " ISNULL(DP.FLG_DESONERADO,'') AS FLG_DESONERADO, " & vbCrLf &
                        " PB.DSC_PRODUTO, " & vbCrLf &
                        " S.DSC_SITUACAO, " & vbCrLf &
                        " T.DSC_TRIBUTACAO, " & vbCrLf &
                        " C.COD_CFOP " & vbCrLf &
                        " FROM TB_DADOS_OPERACAO DP " & vbCrLf &
                        " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf &
                                                " PB.COD_PRODUTO = DP.COD_PRODUTO  " & vbCrLf &
                        " LEFT OUTER JOIN TB_SITUACAO S ON " & vbCrLf &
                                                 " S.COD_SITUACAO = DP.COD_SITUACAO " & vbCrLf &
                        " LEFT OUTER JOIN TB_TRIBUTACAO T ON " & vbCrLf &
                                                 " T.COD_TRIBUTACAO = DP.COD_TRIBUTACAO " & vbCrLf &
                        " LEFT OUTER JOIN TB_CFOP C ON " & vbCrLf &
                                              " C.IDE_CFOP = DP.IDE_CFOP " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " DP.COD_LOJA = @CODLOJA AND " & vbCrLf &
                        " DP.COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf &
                        " DP.FLG_OPERACAO = @FLGOPERACAO AND " & vbCrLf &
                        " DP.FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND " & vbCrLf &
                        " DP.FLG_CGCPF = @FLGCGCPF AND " & vbCrLf &
                        " DP.FLG_ESTADO = @FLGESTADO " & vbCrLf
        ' bProd True limits the list to @CODPRODUTO, matching the switch in DeleteDadosOperacao.
        If bProd = True Then
            DadosOperacao = DadosOperacao & " AND DP.COD_PRODUTO = @CODPRODUTO " & vbCrLf
        End If
        ' Sorting on the joined product description puts rows without a product, whose description
        ' is NULL, first.
        DadosOperacao = DadosOperacao & " ORDER BY PB.DSC_PRODUTO " & vbCrLf

    End Function

    ''' <summary>
    ''' With bPrimeiro True, TOP 1 sits between SELECT and the column list, so exactly one row is
    ''' returned: the first by STATUS_DETALHE, then by DSC_DETALHE. An empty table still yields no
    ''' rows.
    ''' </summary>
    Public Shared Function DetalheProduto(bPrimeiro As Boolean) As String
        Try
            DetalheProduto = " SELECT "
            If bPrimeiro = True Then
                DetalheProduto = DetalheProduto & " TOP 1 "
            End If
            DetalheProduto = DetalheProduto & " COD_DETALHE, " &
                                    " DSC_DETALHE, " &
                                    " STATUS_DETALHE, " &
                                    " DSC_OBS1, " &
                                    " DTA_ULT_ALTERACAO " &
                                     " FROM TB_PRODUTO_DETALHE " &
                                     " ORDER BY STATUS_DETALHE, DSC_DETALHE"

        Catch ex As Exception
            DetalheProduto = String.Empty
        End Try
    End Function

    Public Shared Function DetalheProdutoSts() As String
        Try
            ' Lists the details that have a single bound status, sorted by description.
            DetalheProdutoSts = " SELECT  COD_DETALHE, " &
                                " DSC_DETALHE, " &
                                " STATUS_DETALHE, " &
                                " DSC_OBS1, " &
                                " DTA_ULT_ALTERACAO " &
                                " FROM TB_PRODUTO_DETALHE " &
                                " WHERE STATUS_DETALHE=@STATUSDETALHE " &
                                " ORDER BY DSC_DETALHE"
        Catch ex As Exception
            DetalheProdutoSts = String.Empty
        End Try
    End Function

    Public Shared Function eCommerceLoja(sFiltro As String) As String
        Try
            ' E-commerce entries of the bound loja; the optional filter is added with AND inside
            ' parentheses.
            eCommerceLoja = " SELECT " & vbCrLf &
                            "       COD_ECOMMERCE, " & vbCrLf &
                            "       DSC_ECOMMERCE, " & vbCrLf &
                            "       STATUS_ECOMMERCE," & vbCrLf &
                            "       DTA_ULT_ALTERACAO " & vbCrLf &
                            "    FROM " & vbCrLf &
                            "       TB_ECOMMERCE_CONFIG " & vbCrLf &
                            "    WHERE " & vbCrLf &
                            "       (COD_LOJA = @CODLOJA) " & vbCrLf

            If sFiltro <> String.Empty Then
                eCommerceLoja = eCommerceLoja & " AND " &
                                "    (COD_ECOMMERCE ='" & SqlTexto(sFiltro) & "' OR" &
                                "    DSC_ECOMMERCE LIKE '" & SqlTexto(sFiltro) & "%')" & vbCrLf
            End If

            eCommerceLoja = eCommerceLoja & "    ORDER BY " & vbCrLf &
                                            "       DSC_ECOMMERCE"
        Catch ex As Exception
            eCommerceLoja = String.Empty
        End Try
    End Function

    Public Shared Function EnderecoProduto(sEndereco As String) As String
        Try
            ' Product addresses with the usual optional code-or-prefix filter.
            EnderecoProduto = " SELECT  COD_ENDERECO_PRODUTO, " &
                              " DSC_ENDERECO_PRODUTO " &
                              " FROM TB_ENDERECO_PRODUTO " & vbCrLf

            If sEndereco <> String.Empty Then
                EnderecoProduto = EnderecoProduto & " WHERE COD_ENDERECO_PRODUTO='" & SqlTexto(sEndereco) & "' OR " &
                                  " DSC_ENDERECO_PRODUTO LIKE '" & SqlTexto(sEndereco) & "%'"
            End If

            EnderecoProduto = EnderecoProduto & " ORDER BY DSC_ENDERECO_PRODUTO"
        Catch ex As Exception
            EnderecoProduto = String.Empty
        End Try
    End Function

    Public Shared Function Gavetas(sGaveta As String) As String
        Try
            ' Drawers with the usual optional code-or-prefix filter.
            Gavetas = " SELECT  COD_GAVETAS, " &
                      " DSC_GAVETAS, " &
                      " DTA_ULT_ALTERACAO " &
                      " FROM TB_GAVETAS " & vbCrLf

            If sGaveta <> String.Empty Then
                Gavetas = Gavetas & " WHERE COD_GAVETAS='" & SqlTexto(sGaveta) & "' OR " &
                          " DSC_GAVETAS LIKE '" & SqlTexto(sGaveta) & "%'"
            End If
            Gavetas = Gavetas & " ORDER BY DSC_GAVETAS"

        Catch ex As Exception
            Gavetas = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorNFeLoja(sCodigo As String) As String
        Try
            ' Unlike the other ...Loja queries, no COD_LOJA condition is applied, so NF-e rows of
            ' every loja are returned. COD_LOJA is included in the columns instead.
            GerenciadorNFeLoja = " SELECT  COD_NFE, " &
                                 " DSC_NFE, " &
                                 " STATUS_NFE, " &
                                 " DSC_DESCRICAO, " &
                                 "  COD_LOJA, " &
                                 "  DTA_ULT_ALTERACAO  " &
                                 " FROM TB_NFE_CAD " & vbCrLf

            If sCodigo <> String.Empty Then
                GerenciadorNFeLoja = GerenciadorNFeLoja & " WHERE COD_NFE='" & SqlTexto(sCodigo) & "' OR " &
                                     " DSC_NFE LIKE '" & SqlTexto(sCodigo) & "%'"
            End If

            GerenciadorNFeLoja = GerenciadorNFeLoja & " ORDER BY DSC_NFE"
        Catch ex As Exception
            GerenciadorNFeLoja = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorTEFLoja(sTef As String) As String
        Try
            ' TEF entries of the bound loja, with the optional filter in parentheses after AND.
            GerenciadorTEFLoja = " SELECT " & vbCrLf &
                                 "    COD_TEF, " & vbCrLf &
                                 "    DSC_TEF, " & vbCrLf &
                                 "    STATUS_TEF, " & vbCrLf &
                                 "    DSC_DESCRICAO, " & vbCrLf &
                                 "    COD_LOJA, " & vbCrLf &
                                 "    DTA_ULT_ALTERACAO " & vbCrLf &
                                 " FROM " & vbCrLf &
                                 "    TB_TEF " & vbCrLf &
                                 " WHERE " & vbCrLf &
                                 "    (COD_LOJA = @CODLOJA) " & vbCrLf

            If sTef <> String.Empty Then
                GerenciadorTEFLoja = GerenciadorTEFLoja & " AND (COD_TEF = '" & SqlTexto(sTef) & "' OR " &
                                     " DSC_TEF LIKE '" & SqlTexto(sTef) & "%')" & vbCrLf
            End If

            GerenciadorTEFLoja = GerenciadorTEFLoja & " ORDER BY DSC_TEF " & vbCrLf & " " & vbCrLf

        Catch ex As Exception
            GerenciadorTEFLoja = String.Empty
        End Try
    End Function

    Public Shared Function GrupoComissao(sGrupo As String) As String
        Try
            ' Commission groups with the optional code-or-prefix filter.
            GrupoComissao = " SELECT  COD_GRUPO_COMISSAO, " &
                            " DSC_GRUPO_COMISSAO, " &
                            " DTA_ULT_ALTERACAO  " &
                            " FROM TB_GRUPO_COMISSAO " & vbCrLf

            If sGrupo <> String.Empty Then
                GrupoComissao = GrupoComissao & " WHERE COD_GRUPO_COMISSAO='" & SqlTexto(sGrupo) & "' OR " &
                                " DSC_GRUPO_COMISSAO LIKE '" & SqlTexto(sGrupo) & "%'"
            End If

            GrupoComissao = GrupoComissao & " ORDER BY DSC_GRUPO_COMISSAO"
        Catch ex As Exception
            GrupoComissao = String.Empty
        End Try
    End Function
    Public Shared Function GrupoCliente(sGrupo As String) As String
        Try
            ' Client groups with the optional filter.
            GrupoCliente = " SELECT  COD_GRUPO, " &
                           " DSC_GRUPO " &
                           " FROM TB_GRUPO " & vbCrLf

            If sGrupo <> String.Empty Then
                GrupoCliente = GrupoCliente & " WHERE COD_GRUPO ='" & SqlTexto(sGrupo) & "' OR " &
                               " DSC_GRUPO LIKE '" & SqlTexto(sGrupo) & "%'"
            End If

            GrupoCliente = GrupoCliente & " ORDER BY DSC_GRUPO"
        Catch ex As Exception
            GrupoCliente = String.Empty
        End Try
    End Function

    Public Shared Function GrupoProduto(sGrupo As String) As String
        Try
            ' Product groups with the optional filter.
            GrupoProduto = " SELECT  COD_GRUPO_PRODUTO, " &
                           " DSC_GRUPO_PRODUTO " &
                           " FROM TB_GRUPO_PRODUTO  " & vbCrLf

            If sGrupo <> String.Empty Then
                GrupoProduto = GrupoProduto & " WHERE COD_GRUPO_PRODUTO ='" & SqlTexto(sGrupo) & "' OR " &
                               " DSC_GRUPO_PRODUTO LIKE '" & SqlTexto(sGrupo) & "%'"
            End If

            GrupoProduto = GrupoProduto & " ORDER BY DSC_GRUPO_PRODUTO"
        Catch ex As Exception
            GrupoProduto = String.Empty
        End Try
    End Function

    Public Shared Function ICMSEntradaSaida(sInter As String) As String
        Try
            ' Rows for one loja and FLAG_INTER_ESTADUAL value. A NULL PER_ALIQUOTA comes back as
            ' 0.00, and IDE_INTER_ESTADUAL is returned for the delete and update that key on it.
            ICMSEntradaSaida = " SELECT  COD_INTER_ESTADUAL, " &
                               " DSC_INTER_ESTADUAL, " &
                               " ISNULL(PER_ALIQUOTA,0.00) AS PER_ALIQUOTA, "
            ' The second append starts with a space, which keeps "PER_ALIQUOTA," and the next
            ' column apart.
            ICMSEntradaSaida = ICMSEntradaSaida & " FLAG_INTER_ESTADUAL, " &
                               " IDE_INTER_ESTADUAL " &
                               " FROM TB_INTER_ESTADUAL " &
                               " WHERE  FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL AND " &
                               " COD_LOJA = @CODLOJA " & vbCrLf

            If sInter <> String.Empty Then
                ICMSEntradaSaida = ICMSEntradaSaida & " AND (COD_INTER_ESTADUAL ='" & SqlTexto(sInter) & "' OR " &
                                   " DSC_INTER_ESTADUAL LIKE '" & SqlTexto(sInter) & "%')"
            End If

            ICMSEntradaSaida = ICMSEntradaSaida & "  ORDER BY DSC_INTER_ESTADUAL"
        Catch ex As Exception
            ICMSEntradaSaida = String.Empty
        End Try
    End Function

    Public Shared Function IcmsRelacionado(sUF As String, sPerOrigem As String) As String
        Try
            ' Both percentages are converted to DECIMAL(10,2), with NULL read as 0. The loja is
            ' always a condition, and UF and PER_ORIGEM narrow the result only when given. There
            ' is no ORDER BY, so row order is up to the server.
            IcmsRelacionado = " SELECT " & _
                              "    CONVERT(DECIMAL(10,2), ISNULL(PER_ORIGEM,0)) AS PER_ORIGEM, " & _
                              "    CONVERT(DECIMAL(10,2), ISNULL(PER_DESTINO,0)) AS PER_DESTINO, " & vbCrLf & _
                              "    UF, " & vbCrLf & _
                              "    DTA_ULT_ALTERACAO" & _
                              " FROM TB_ICMS_RELACIONADO " & vbCrLf & _
                              "    WHERE COD_LOJA=@CODLOJA" & vbCrLf

            If sUF <> String.Empty Then
                IcmsRelacionado = IcmsRelacionado & " AND UF='" & SqlTexto(sUF) & "'"
            End If

            ' A comma is turned into a dot before quoting, so "12,5" is compared as '12.5', in the
            ' form the server expects for a decimal.
            If sPerOrigem <> String.Empty Then
                IcmsRelacionado = IcmsRelacionado & " AND PER_ORIGEM='" & SqlTexto(sPerOrigem.Replace(",", ".")) & "'"
            End If

        Catch ex As Exception
            IcmsRelacionado = String.Empty
        End Try
    End Function

    Public Shared Function IcmsSelect() As String
        Try
            ' Looks up one row by code, flag and loja; all three parameters must be bound.
            IcmsSelect = " SELECT  COD_INTER_ESTADUAL, " & _
                         " DSC_INTER_ESTADUAL, " & _
                         " PER_ALIQUOTA, " & _
                         " FLAG_INTER_ESTADUAL, " & _
                         " COD_LOJA, " & _
                         " DTA_ULT_ALTERACAO, " & _
                         " IDE_INTER_ESTADUAL " & _
                         " FROM TB_INTER_ESTADUAL " & _
                         " WHERE  COD_INTER_ESTADUAL = @CODINTERESTADUAL AND " & _
                         " FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL AND " & _
                         " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            IcmsSelect = String.Empty
        End Try
    End Function

    Public Shared Function ImpressorasChequeLoja(sImpChq As String) As String
        Try
            ' Cheque printers of the bound loja with the parenthesised filter.
            ImpressorasChequeLoja = " SELECT  COD_IMPRESSORAS_CHEQUE, " &
                                " DSC_IMPRESSORAS_CHEQUE, " &
                                " DSC_COMPLEMENTO, " &
                                " DSC_AUXILIAR, " &
                                " COD_LOJA, " &
                                " DTA_ULT_ALTERACAO  " &
                                " FROM TB_IMPRESSORAS_CHEQUE " &
                                " WHERE  COD_LOJA = @CODLOJA " & vbCrLf

            If sImpChq <> String.Empty Then
                ImpressorasChequeLoja = ImpressorasChequeLoja & " AND (COD_IMPRESSORAS_CHEQUE ='" & SqlTexto(sImpChq) & "' OR " &
                                        " DSC_IMPRESSORAS_CHEQUE LIKE '" & SqlTexto(sImpChq) & "%')"
            End If

            ImpressorasChequeLoja = ImpressorasChequeLoja & " ORDER BY DSC_IMPRESSORAS_CHEQUE"
        Catch ex As Exception
            ImpressorasChequeLoja = String.Empty
        End Try
    End Function

    Public Shared Function ImpressorasFiscalLoja(sImpFiscal As String) As String
        Try
            ' Fiscal printers of the bound loja with the parenthesised filter.
            ImpressorasFiscalLoja = " SELECT  COD_IMPRESSORAS_FISCAL, " &
                                " DSC_IMPRESSORAS_FISCAL, " &
                                " DSC_COMPLEMENTO, " &
                                " DSC_AUXILIAR, " &
                                " COD_LOJA, " &
                                " DTA_ULT_ALTERACAO  " &
                                " FROM TB_IMPRESSORAS_FISCAL " &
                                " WHERE  COD_LOJA = @CODLOJA " & vbCrLf

            If sImpFiscal <> String.Empty Then
                ImpressorasFiscalLoja = ImpressorasFiscalLoja & " AND (COD_IMPRESSORAS_FISCAL ='" & SqlTexto(sImpFiscal) & "' OR " &
                                        " DSC_IMPRESSORAS_FISCAL LIKE '" & SqlTexto(sImpFiscal) & "%')"
            End If

            ImpressorasFiscalLoja = ImpressorasFiscalLoja & " ORDER BY DSC_IMPRESSORAS_FISCAL"
        Catch ex As Exception
            ImpressorasFiscalLoja = String.Empty
        End Try
    End Function

    Public Shared Function LinhaProduto(sLinha As String) As String
        Try
            ' Product lines with code, description and discount columns; PER_DESCONTO is returned
            ' as stored, NULL included.
            LinhaProduto = " SELECT  COD_LINHA_PRODUTO, " &
                           " DSC_LINHA_PRODUTO, " &
                           " FLAG_DESCONTO, " &
                           " PER_DESCONTO " &
                           " FROM TB_LINHA_PRODUTO "

            ' With a filter, no ORDER BY is added, so matching rows come back in whatever order
            ' the server returns. The ORDER BY is only in the unfiltered branch.
            If sLinha <> String.Empty Then
                LinhaProduto = LinhaProduto & " WHERE COD_LINHA_PRODUTO ='" & SqlTexto(sLinha) & "' OR " &
                               " DSC_LINHA_PRODUTO LIKE '" & SqlTexto(sLinha) & "%'"
            Else
                LinhaProduto = LinhaProduto & " ORDER BY DSC_LINHA_PRODUTO"
            End If

        Catch ex As Exception
            LinhaProduto = String.Empty
        End Try
    End Function
    Public Shared Function LinhaProdutoUti() As String
        Try
            ' Seven SELECTs in one batch, each bound to the same @CODLINHAPRODUTO. A data reader
            ' must advance through the result sets in this order: supplier discount, products,
            ' commission groups, promotions, blocked lines, standard selections with their status,
            ' and line-product blocks. A result set with rows shows that the line is referenced in
            ' that table.
            LinhaProdutoUti = " SELECT TOP 1 COD_LINHA_PRODUTO FROM TB_FORNECEDOR_DESCONTO WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO" & vbCrLf &
                              "  SELECT TOP 1 COD_LINHA_PRODUTO  FROM TB_PRODUTO_BASICO WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO" & vbCrLf &
                              "  SELECT TOP 1 COD_LINHA_PRODUTO  FROM TB_GRUPO_COMISSAO_LINHA WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO" & vbCrLf &
                              "  SELECT TOP 1 COD_LINHA_PRODUTO  FROM TB_PROMO_LINHA WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO" & vbCrLf &
                              "  SELECT STS_LINHA_BLOQUEADA FROM TB_LINHA_BLOQUEADA WHERE COD_LINHA_PRODUTO =  @CODLINHAPRODUTO ORDER BY STS_LINHA_BLOQUEADA " & vbCrLf &
                              "  SELECT PS.FLAG_STATUS, LP.COD_SELECAO FROM TB_LINHA_PADRAO LP LEFT OUTER JOIN TB_PADRAO_SELECAO PS ON PS.COD_SELECAO = LP.COD_SELECAO WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO ORDER BY FLAG_STATUS" & vbCrLf &
                              "  SELECT COD_LINHA_PRODUTO FROM TB_LINHA_PROD_BLOQ WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO"

        Catch ex As Exception
            LinhaProdutoUti = String.Empty
        End Try
    End Function

    Public Shared Function MilhagemPremio(sPremio As String) As String
        Try
            ' Mileage prizes with the optional filter in parentheses.
            MilhagemPremio = " SELECT  COD_MILHAGEM_PREMIO, " &
                    " DSC_MILHAGEM_PREMIO, " &
                    " QTD_MILHAGEM_PREMIO, " &
                    " DTA_ULT_ALTERACAO  " &
                    " FROM TB_MILHAGEM_PREMIO " & vbCrLf

            If sPremio <> String.Empty Then
                MilhagemPremio = MilhagemPremio & " WHERE (COD_MILHAGEM_PREMIO ='" & SqlTexto(sPremio) & "' OR " &
                        " DSC_MILHAGEM_PREMIO LIKE '" & SqlTexto(sPremio) & "%')"
            End If
            MilhagemPremio = MilhagemPremio & " ORDER BY DSC_MILHAGEM_PREMIO"

        Catch ex As Exception
            MilhagemPremio = String.Empty
        End Try
    End Function

    Public Shared Function MVA(sMva As String) As String
        Try
            ' PER_INTER_ESTADUAL is returned under the alias PER_ITENS_ESTADUAL, so readers must
            ' look it up by that name. NULL percentages come back as 0.
            MVA = " SELECT  COD_MVA, " &
                  " DSC_MVA, " &
                  " ISNULL(PER_ESTADUAL,0) AS PER_ESTADUAL, " &
                  " ISNULL(PER_INTER_ESTADUAL,0) AS PER_ITENS_ESTADUAL  " &
                  " FROM TB_MVA " & vbCrLf

            If sMva <> String.Empty Then
                MVA = MVA & " WHERE (COD_MVA ='" & SqlTexto(sMva) & "' OR " &
                  " DSC_MVA LIKE '" & SqlTexto(sMva) & "%')"
            End If

            MVA = MVA & " ORDER BY DSC_MVA "

        Catch ex As Exception
            MVA = String.Empty
        End Try
    End Function

    Public Shared Function PBMLoja(sPbm As String) As String
        Try
            ' Despite the suffix, no loja condition is used; every PBM matching the optional
            ' filter is returned.
            PBMLoja = " SELECT  COD_PBM, " & _
                      " DSC_PBM, " & _
                      " STATUS_PBM, " & _
                      "DTA_ULT_ALTERACAO  " & _
                      " FROM TB_PBM " & vbCrLf

            If sPbm <> String.Empty Then
                PBMLoja = PBMLoja & " WHERE (COD_PBM ='" & SqlTexto(sPbm) & "' OR " & _
                      " DSC_PBM LIKE '" & SqlTexto(sPbm) & "%')"
            End If

            PBMLoja = PBMLoja & " ORDER BY DSC_PBM"

        Catch ex As Exception
            PBMLoja = String.Empty
        End Try
    End Function

    Public Shared Function PesqDSCDetalheProd() As String
        Try
            ' The prefix match is built on the server as @DSCDETALHE + '%', so the bound value
            ' stays a parameter. Only details with the bound status are returned, in no set order.
            PesqDSCDetalheProd = " SELECT  COD_DETALHE, " &
                                 " DSC_DETALHE, " &
                                 " STATUS_DETALHE, " &
                                 " DSC_OBS1, " &
                                 " DTA_ULT_ALTERACAO " &
                                 " FROM TB_PRODUTO_DETALHE " &
                                 " WHERE DSC_DETALHE LIKE  @DSCDETALHE + '%' " &
                                 " AND STATUS_DETALHE=@STATUSDETALHE"

        Catch ex As Exception
            PesqDSCDetalheProd = String.Empty
        End Try
    End Function

    Public Shared Function PesqCODDetalheProd() As String
        Try
            ' Exact lookup by code and status; a detail under another status is not found.
            PesqCODDetalheProd = " SELECT  COD_DETALHE, " &
                                 " DSC_DETALHE, " &
                                 " STATUS_DETALHE, " &
                                 " DSC_OBS1, " &
                                 " DTA_ULT_ALTERACAO " &
                                 " FROM TB_PRODUTO_DETALHE " &
                                 " WHERE COD_DETALHE=@CODDETALHE AND STATUS_DETALHE=@STATUSDETALHE"
        Catch ex As Exception
            PesqCODDetalheProd = String.Empty
        End Try
    End Function
    Public Shared Function PlanoContabeis(iIDE_CFOP As Integer, sCOD_LOJA As String) As String
        ' Reads the accounting-plan row for one IDE_CFOP and loja, both as literals, with the same
        ' key as PlanoContabeisInsert. An empty result means the insert will take its INSERT
        ' branch.
        PlanoContabeis = " SELECT" & vbCrLf &
                         " IDE_CFOP," & vbCrLf &
                         " COD_LOJA," & vbCrLf &
                         " COD_CONTA," & vbCrLf &
                         " COD_TIPO_CONTA," & vbCrLf &
                         " NRO_CONTA_ANALITICA," & vbCrLf &
                         " COD_CONTA_ANALITICA," & vbCrLf &
                         " DSC_CONTA_ANALITICA," & vbCrLf &
                         " COD_CONTA_CORRELACIONADA," & vbCrLf &
                         " DTA_ULT_ALTERACAO" & vbCrLf &
                         " FROM TB_PLANO_CONTABEIS " & vbCrLf &
                         " WHERE " & vbCrLf &
                         " IDE_CFOP = '" & iIDE_CFOP & "' AND " & vbCrLf &
                         " COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "'" & vbCrLf

    End Function

    Public Shared Function PlanodeContas() As String
        Try
            ' Unfiltered list of accounts sorted by description.
            PlanodeContas = " SELECT  COD_PLANO_CONTAS, " &
                            " DSC_PLANO_CONTAS, " &
                            " DSC_COMPLEMENTO, " &
                            " DSC_AUXILIAR, " &
                            " DTA_ULT_ALTERACAO  " &
                            " FROM TB_PLANO_CONTAS " &
                            " ORDER BY DSC_PLANO_CONTAS"

        Catch ex As Exception
            PlanodeContas = String.Empty
        End Try
    End Function

    Public Shared Function OcorrenciaEstoque(sOcor As String) As String
        Try
            ' Like LinhaProduto, the ORDER BY is added only when there is no filter.
            OcorrenciaEstoque = " SELECT  COD_OCORRENCIA_ESTOQUE, " &
                                " DSC_OCORRENCIA_ESTOQUE, " &
                                " TIP_OCORRENCIA_ESTOQUE, " &
                                " FLAG_PSICO, " &
                                " FLAG_OPERACAO " &
                                " FROM TB_OCORRENCIA_ESTOQUE " & vbCrLf

            If sOcor <> String.Empty Then
                OcorrenciaEstoque = OcorrenciaEstoque & " WHERE COD_OCORRENCIA_ESTOQUE='" & SqlTexto(sOcor) & "' OR " & vbCrLf &
                                    " DSC_OCORRENCIA_ESTOQUE LIKE '" & SqlTexto(sOcor) & "%'"

            Else
                OcorrenciaEstoque = OcorrenciaEstoque & " ORDER BY DSC_OCORRENCIA_ESTOQUE"
            End If

        Catch ex As Exception
            OcorrenciaEstoque = String.Empty
        End Try
    End Function


    Public Shared Function Operacao_Fiscal(sCodClassificacao As String, sDscOperacao As String) As String
        Try
            ' Returns one classification's operations with the descriptive columns from CFOP,
            ' operation type, origin, taxation, situation and MVA. The LEFT OUTER JOINs keep
            ' operations whose lookups are missing, and those columns then read NULL. Both filters
            ' are literals; no loja condition is applied.
            Operacao_Fiscal = " SELECT " & vbCrLf &
                              " TB_CFOP.COD_CFOP, " & vbCrLf &
                              " TB_CFOP.DSC_CFOP, " & vbCrLf &
                              " TB_TIPO_OPERACAO.DSC_TIPO_OPERACAO, " & vbCrLf &
                              " TB_ORIGEM.DSC_ORIGEM, " & vbCrLf &
                              " TB_TRIBUTACAO.DSC_TRIBUTACAO, " & vbCrLf &
                              " TB_SITUACAO.DSC_SITUACAO, " & vbCrLf &
                              " TB_MVA.DSC_MVA, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.FLG_PRINCIPAL, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.PER_TRIBUTACAO, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.PER_SITUACAO, " & vbCrLf &
                              " TB_OPERACAO_FISCAL.VLR_IPI " & vbCrLf &
                              " FROM TB_OPERACAO_FISCAL " & vbCrLf &
                              " LEFT OUTER JOIN TB_CFOP on " & vbCrLf &
                              " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf &
                              " LEFT OUTER JOIN  TB_TIPO_OPERACAO on " & vbCrLf &
                              " TB_TIPO_OPERACAO.COD_TIPO_OPERACAO = TB_OPERACAO_FISCAL.flg_tipo_operacao " & vbCrLf &
                              " LEFT OUTER JOIN TB_ORIGEM on " & vbCrLf &
                              " TB_ORIGEM.COD_ORIGEM = TB_OPERACAO_FISCAL.COD_ORIGEM " & vbCrLf &
                              " LEFT OUTER JOIN TB_TRIBUTACAO on " & vbCrLf &
                              " TB_TRIBUTACAO.COD_TRIBUTACAO = TB_OPERACAO_FISCAL.COD_TRIBUTACAO " & vbCrLf &
                              " LEFT OUTER JOIN TB_SITUACAO on " & vbCrLf &
                              " TB_SITUACAO.COD_SITUACAO = TB_OPERACAO_FISCAL.COD_SITUACAO " & vbCrLf &
                              " LEFT OUTER JOIN TB_MVA on " & vbCrLf &
                              " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & SqlTexto(sCodClassificacao) & "' AND " & vbCrLf &
                              " TB_OPERACAO_FISCAL.DSC_OPERACAO = '" & SqlTexto(sDscOperacao) & "' " & vbCrLf
        Catch ex As Exception
            Operacao_Fiscal = String.Empty
        End Try
    End Function

    Public Shared Function OperacaoFiscal() As String
        ' Returns a single COUNT(*), so it suits ExecuteScalar; 0 means no operation exists yet
        ' for this loja, classification and set of four flags.
        OperacaoFiscal = " SELECT COUNT(*) " & vbCrLf &
                         " FROM TB_OPERACAO_FISCAL " & vbCrLf &
                         " WHERE " & vbCrLf &
                         " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf &
                         " COD_LOJA = @CODLOJA AND " & vbCrLf &
                         " FLG_CGCPF = @FLAGCGCPF AND " & vbCrLf &
                         " FLG_ESTADO = @FLAGESTADO AND " & vbCrLf &
                         " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO AND " & vbCrLf &
                         " FLG_OPERACAO = @FLAGOPERACAO " & vbCrLf
    End Function

    Public Shared Function SelecteCommerce() As String
        Try
            ' Looks up one e-commerce configuration by code and loja.
            SelecteCommerce = " SELECT " & vbCrLf &
                              "       COD_ECOMMERCE, " & vbCrLf &
                              "       DSC_ECOMMERCE, " & vbCrLf &
                              "       STATUS_ECOMMERCE, " & vbCrLf &
                              "       DTA_ULT_ALTERACAO " & vbCrLf &
                              "    FROM " &
                              "       TB_ECOMMERCE_CONFIG " & vbCrLf &
                              "    WHERE" & vbCrLf &
                              "       COD_ECOMMERCE = @CODECOMMERCE AND " & vbCrLf &
                              "       COD_LOJA = @CODLOJA "

        Catch ex As Exception
            SelecteCommerce = String.Empty
        End Try
    End Function

    Public Shared Function SelectOperacao() As String
        Try
            ' Returns DSC_OPERACAO from every row without DISTINCT, so a description used by
            ' several rows is repeated.
            SelectOperacao = " SELECT  DSC_OPERACAO " &
                             " FROM TB_OPERACAO_FISCAL " &
                             " ORDER BY DSC_OPERACAO "

        Catch ex As Exception
            SelectOperacao = String.Empty
        End Try
    End Function

    Public Shared Function SelectClassificacaoFiscal() As String
        Try
            ' The parameter named @DSCCLASSIFICACAO is compared with COD_CLASSIFICACAO, so the
            ' caller must bind the code under that name.
            SelectClassificacaoFiscal = " SELECT  COD_CLASSIFICACAO, " &
                                        " DSC_CLASSIFICACAO, " &
                                        " DTA_ULT_ALTERACAO " &
                                        " FROM TB_CLASSIFICACAO " &
                                        " WHERE  COD_CLASSIFICACAO=@DSCCLASSIFICACAO"
        Catch ex As Exception
            SelectClassificacaoFiscal = String.Empty
        End Try
    End Function

    Public Shared Function SelectDscClasFis() As String
        ' Finds a classification by exact description; TOP 1 keeps the result to one row even if
        ' descriptions repeat. ClassificacaoFiscalInsert uses the same description test before it
        ' inserts.
        SelectDscClasFis = " SELECT TOP 1 " & vbCrLf &
                           " COD_CLASSIFICACAO, " & vbCrLf &
                           " DSC_CLASSIFICACAO " & vbCrLf &
                           " FROM TB_CLASSIFICACAO " & vbCrLf &
                           " WHERE " & vbCrLf &
                           " DSC_CLASSIFICACAO = @DSCCLASSIFICACAO "
    End Function

    Public Shared Function SelectPBM() As String
        Try
            ' Looks up one PBM by code.
            SelectPBM = " SELECT " & vbCrLf & _
                        " COD_PBM, " & vbCrLf & _
                        " DSC_PBM, " & vbCrLf & _
                        " STATUS_PBM, " & vbCrLf & _
                        " DTA_ULT_ALTERACAO  " & vbCrLf & _
                        " FROM TB_PBM " & vbCrLf & _
                        " WHERE" & vbCrLf & _
                        " COD_PBM=@CODPBM "

        Catch ex As Exception
            SelectPBM = String.Empty
        End Try
    End Function

    Public Shared Function SetorClientes(sSetor As String) As String
        Try
            ' Client sectors; the filter and the ORDER BY are exclusive, as in LinhaProduto.
            SetorClientes = " SELECT  COD_SETOR, " &
                            " DSC_SETOR " &
                            " FROM TB_SETOR " & vbCrLf

            If sSetor <> String.Empty Then
                SetorClientes = SetorClientes & " WHERE COD_SETOR ='" & SqlTexto(sSetor) & "' OR" & vbCrLf &
                                "  DSC_SETOR LIKE '" & SqlTexto(sSetor) & "%'" & vbCrLf
            Else
                SetorClientes = SetorClientes & " ORDER BY DSC_SETOR"

            End If

        Catch ex As Exception
            SetorClientes = String.Empty
        End Try
    End Function
    Public Shared Function SituacaoTributaria(sSituacao As String) As String
        Try
            ' Tax situations; sorting happens only when no filter is given.
            SituacaoTributaria = " SELECT  COD_SITUACAO, " &
                                 " DSC_SITUACAO " &
                                 " FROM TB_SITUACAO " & vbCrLf

            If sSituacao <> String.Empty Then
                SituacaoTributaria = SituacaoTributaria & " WHERE COD_SITUACAO='" & SqlTexto(sSituacao) & "' OR" & vbCrLf &
                                     " DSC_SITUACAO LIKE '" & SqlTexto(sSituacao) & "%'"

            Else
                SituacaoTributaria = SituacaoTributaria & " ORDER BY DSC_SITUACAO"
            End If

        Catch ex As Exception
            SituacaoTributaria = String.Empty
        End Try
    End Function

    Public Shared Function Tributos(sTrib As String) As String
        Try
            ' Taxations; sorting happens only without a filter.
            Tributos = " SELECT  COD_TRIBUTACAO, " &
                       " DSC_TRIBUTACAO " &
                       " FROM TB_TRIBUTACAO " & vbCrLf

            If sTrib <> String.Empty Then
                Tributos = Tributos & " WHERE COD_TRIBUTACAO='" & SqlTexto(sTrib) & "' OR" & vbCrLf &
                "  DSC_TRIBUTACAO LIKE '" & SqlTexto(sTrib) & "%'"
            Else
                Tributos = Tributos & " ORDER BY DSC_TRIBUTACAO "
            End If


        Catch ex As Exception
            Tributos = String.Empty
        End Try
    End Function

    Public Shared Function TipoCliente(sTipo As String) As String
        Try
            ' Client types; sorting happens only without a filter.
            TipoCliente = " SELECT  COD_TIPO_CLIENTE, " &
                          " DSC_TIPO_CLIENTE " &
                          " FROM TB_TIPO_CLIENTE " & vbCrLf

            If sTipo <> String.Empty Then
                TipoCliente = TipoCliente & "WHERE COD_TIPO_CLIENTE='" & SqlTexto(sTipo) & "' OR" & vbCrLf &
                              " DSC_TIPO_CLIENTE LIKE '" & SqlTexto(sTipo) & "%'"

            Else
                TipoCliente = TipoCliente & " ORDER BY DSC_TIPO_CLIENTE "

            End If
        Catch ex As Exception
            TipoCliente = String.Empty
        End Try
    End Function

    Public Shared Function TipoDocumento(sDoc As String) As String
        Try
            ' Document types; sorting happens only without a filter.
            TipoDocumento = " SELECT  COD_TIPO_DOCUMENTO, " &
                            " DSC_TIPO_DOCUMENTO " &
                            " FROM TB_TIPO_DOCUMENTO " & vbCrLf

            If sDoc <> String.Empty Then
                TipoDocumento = TipoDocumento & " WHERE COD_TIPO_DOCUMENTO='" & SqlTexto(sDoc) & "' OR" & vbCrLf &
                                " DSC_TIPO_DOCUMENTO LIKE '" & SqlTexto(sDoc) & "%'"
            Else
                TipoDocumento = TipoDocumento & " ORDER BY DSC_TIPO_DOCUMENTO "
            End If

        Catch ex As Exception
            TipoDocumento = String.Empty
        End Try
    End Function

    Public Shared Function TipoFornecedor(stipo As String) As String
        Try
            ' Reads TB_TIPO_FABRICANTE. Unlike the lookups just above, it sorts whether or not a
            ' filter is applied.
            TipoFornecedor = " SELECT  COD_TIPO_FABRICANTE, " &
                             " DSC_TIPO_FABRICANTE " &
                             " FROM TB_TIPO_FABRICANTE " & vbCrLf

            If stipo <> String.Empty Then
                TipoFornecedor = TipoFornecedor & " WHERE COD_TIPO_FABRICANTE='" & SqlTexto(stipo) & "' OR" & vbCrLf &
                                 "  DSC_TIPO_FABRICANTE LIKE '" & SqlTexto(stipo) & "%'"
            End If

            TipoFornecedor = TipoFornecedor & " ORDER BY DSC_TIPO_FABRICANTE "

        Catch ex As Exception
            TipoFornecedor = String.Empty
        End Try
    End Function

    Public Shared Function TipoLivro(sLivro As String) As String
        Try
            ' Book types with the date column; always sorted.
            TipoLivro = " SELECT  COD_TIPO_LIVRO, " &
                        " DSC_TIPO_LIVRO ,  DTA_ULT_ALTERACAO  " &
                        " FROM TB_TIPO_LIVRO " & vbCrLf

            If sLivro <> String.Empty Then
                TipoLivro = TipoLivro & " WHERE COD_TIPO_LIVRO='" & SqlTexto(sLivro) & "' OR" & vbCrLf &
                "  DSC_TIPO_LIVRO LIKE '" & SqlTexto(sLivro) & "%'"
            End If

            TipoLivro = TipoLivro & " ORDER BY DSC_TIPO_LIVRO"

        Catch ex As Exception
            TipoLivro = String.Empty
        End Try
    End Function

    Public Shared Function TipoReceituario(sTipo As String) As String
        Try
            ' Receituario types, always sorted; COD_LOJA is neither returned nor filtered.
            TipoReceituario = " SELECT  COD_RECEITUARIO, " &
                              " DSC_RECEITUARIO, " &
                              " DTA_ULT_ALTERACAO  " &
                              " FROM TB_RECEITUARIO " & vbCrLf

            If sTipo <> String.Empty Then
                TipoReceituario = TipoReceituario & " WHERE COD_RECEITUARIO='" & SqlTexto(sTipo) & "' OR" & vbCrLf &
                                  "  DSC_RECEITUARIO LIKE '" & SqlTexto(sTipo) & "%'"
            End If

            TipoReceituario = TipoReceituario & " ORDER BY DSC_RECEITUARIO"

        Catch ex As Exception
            TipoReceituario = String.Empty
        End Try
    End Function

    Public Shared Function TipoOperacao(sTipo As String) As String
        Try
            ' Operation types from TB_TIPO_OPERACAO, the table that Operacao_Fiscal joins on
            ' FLG_TIPO_OPERACAO.
            TipoOperacao = " SELECT  COD_TIPO_OPERACAO, " &
                           " DSC_TIPO_OPERACAO " &
                           " FROM TB_TIPO_OPERACAO " & vbCrLf

            If sTipo <> String.Empty Then
                TipoOperacao = TipoOperacao & " WHERE COD_TIPO_OPERACAO='" & SqlTexto(sTipo) & "' OR" & vbCrLf &
                                              "  DSC_TIPO_OPERACAO LIKE '" & SqlTexto(sTipo) & "%'"

            End If
            TipoOperacao = TipoOperacao & " ORDER BY DSC_TIPO_OPERACAO"
        Catch ex As Exception
            TipoOperacao = String.Empty
        End Try
    End Function

    Public Shared Function TipoProduto(sTipo As String) As String
        Try
            ' Product types; sorting happens only without a filter.
            TipoProduto = " SELECT  COD_TIPO_PRODUTO, " &
                          " DSC_TIPO_PRODUTO " &
                          " FROM TB_TIPO_PRODUTO " & vbCrLf

            If sTipo <> String.Empty Then
                TipoProduto = TipoProduto & " WHERE COD_TIPO_PRODUTO='" & SqlTexto(sTipo) & "' OR" & vbCrLf &
                                            "  DSC_TIPO_PRODUTO LIKE '" & SqlTexto(sTipo) & "%'"

            Else
                TipoProduto = TipoProduto & " ORDER BY DSC_TIPO_PRODUTO "

            End If

        Catch ex As Exception
            TipoProduto = String.Empty
        End Try
    End Function

    Public Shared Function UnidadeProduto(sUnid As String) As String
        Try
            ' Units; sorting happens only without a filter.
            UnidadeProduto = " SELECT  COD_UNIDADE, " &
                             " DSC_UNIDADE " &
                             " FROM TB_UNIDADE " & vbCrLf

            If sUnid <> String.Empty Then
                UnidadeProduto = UnidadeProduto & " WHERE COD_UNIDADE ='" & SqlTexto(sUnid) & "' OR" &
                                 "  DSC_UNIDADE LIKE '" & SqlTexto(sUnid) & "%' "
            Else
                UnidadeProduto = UnidadeProduto & " ORDER BY DSC_UNIDADE "

            End If

        Catch ex As Exception
            UnidadeProduto = String.Empty
        End Try
    End Function

    Public Shared Function UnidadesFederecao(sUf As String) As String
        Try
            ' States; the filter matches either the UF code or a description prefix.
            UnidadesFederecao = " SELECT  UF, " &
                                " DSC_UF " &
                                " FROM TB_UF " & vbCrLf

            If sUf <> String.Empty Then
                UnidadesFederecao = UnidadesFederecao & " WHERE UF='" & SqlTexto(sUf) & "' OR" & vbCrLf &
                                    " DSC_UF LIKE '" & SqlTexto(sUf) & "%'"
            End If

            UnidadesFederecao = UnidadesFederecao & " ORDER BY DSC_UF "

        Catch ex As Exception
            UnidadesFederecao = String.Empty
        End Try
    End Function

    Public Shared Function ViaAplicacao(sVia As String) As String
        Try
            ' Application routes with the optional filter; always sorted.
            ViaAplicacao = " SELECT  COD_TB_VIA_APLICACAO, " &
                           " DSC_TB_VIA_APLICACAO, " &
                           " DTA_ULT_ALTERACAO  " &
                           " FROM TB_VIA_APLICACAO " & vbCrLf

            If sVia <> String.Empty Then
                ViaAplicacao = ViaAplicacao & " WHERE COD_TB_VIA_APLICACAO='" & SqlTexto(sVia) & "' OR" & vbCrLf &
                               " DSC_TB_VIA_APLICACAO LIKE '" & SqlTexto(sVia) & "%'"
            End If

            ViaAplicacao = ViaAplicacao & " ORDER BY DSC_TB_VIA_APLICACAO"
        Catch ex As Exception
            ViaAplicacao = String.Empty
        End Try
    End Function

    Public Shared Function MotivoEstorno(sMotivo As String) As String
        Try
            ' Reversal reasons with the optional filter; always sorted.
            MotivoEstorno = " SELECT  COD_MOTIVO_ESTORNO, " &
                            " DSC_MOTIVO_ESTORNO, " &
                            " DTA_ULT_ALTERACAO  " &
                            " FROM TB_MOTIVO_ESTORNO " & vbCrLf

            If sMotivo <> String.Empty Then
                MotivoEstorno = MotivoEstorno & " WHERE COD_MOTIVO_ESTORNO='" & SqlTexto(sMotivo) & "' OR" & vbCrLf &
                " DSC_MOTIVO_ESTORNO LIKE '" & SqlTexto(sMotivo) & "%'"
            End If

            MotivoEstorno = MotivoEstorno & " ORDER BY DSC_MOTIVO_ESTORNO"

        Catch ex As Exception
            MotivoEstorno = String.Empty
        End Try
    End Function

    Public Shared Function VerificaPrincipal(sCodClassificacao As String) As String
        Try
            ' Finds the operations of a classification that are flagged principal ('S') for one
            ' loja. The classification is quoted from the argument and the loja is spliced in from
            ' sCodLoja. ReplicaOper keeps this flag on a single row when it inserts a principal
            ' operation.
            VerificaPrincipal = " SELECT  FLG_PRINCIPAL, " &
                                " COD_CLASSIFICACAO , " &
                                " DSC_OPERACAO , " &
                                " FLG_TIPO_OPERACAO  FROM TB_OPERACAO_FISCAL " &
                                " WHERE  COD_CLASSIFICACAO = '" & SqlTexto(sCodClassificacao) & "' AND " &
                                " FLG_PRINCIPAL = 'S' AND " &
                                " COD_LOJA = '" & SqlTexto(sCodLoja) & "' "
        Catch ex As Exception
            VerificaPrincipal = String.Empty
        End Try
    End Function

    Public Shared Function SelectLinha() As String
        Try
            ' Reads one product line by code, with a NULL PER_DESCONTO returned as 0.
            SelectLinha = " SELECT  COD_LINHA_PRODUTO, " &
                          " DSC_LINHA_PRODUTO, " &
                          " FLAG_DESCONTO, " &
                          " ISNULL(PER_DESCONTO,0) AS PER_DESCONTO, " &
                          " DTA_ULT_ALTERACAO " &
                          " FROM TB_LINHA_PRODUTO " &
                          " WHERE  COD_LINHA_PRODUTO = @CODLINHAPRODUTO "
        Catch ex As Exception
            SelectLinha = String.Empty
        End Try
    End Function

    'UPDATE
    'UPDATE
    'UPDATE
    'UPDATE
    Public Shared Function AcompanhamentoUpdate() As String
        ' Updates by COD_ACOMP_PRODUTO alone while setting FLAG_ACOMP and the group, so every row
        ' with that code takes the new values. AcompanhamentoDelete, in contrast, needs all three
        ' key parts to match.
        Try
            AcompanhamentoUpdate = "UPDATE  TB_ACOMP_PRODUTO SET " &
                                   "DSC_ACOMP_PRODUTO=@DSCACOMPPRODUTO, " &
                                   "FLAG_ACOMP=@FLAGACOMP, COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO, " &
                                   "DTA_ULT_ALTERACAO=GETDATE()" &
                                   " WHERE COD_ACOMP_PRODUTO=@CODACOMPPRODUTO"

        Catch ex As Exception
            AcompanhamentoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ApresentaProdutoUpdate() As String
        Try
            ' The product group is in the WHERE clause, not in SET, so this text changes only the
            ' description; moving a presentation to another group takes a delete and an insert.
            ApresentaProdutoUpdate = "UPDATE  TB_APRESENTACAO SET " &
                            "DSC_APRESENTACAO=@DSCAPRESENTACAO, DTA_ULT_ALTERACAO=GETDATE()" &
                            " WHERE COD_APRESENTACAO=@CODAPRESENTACAO" &
                            " AND COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO"

        Catch ex As Exception
            ApresentaProdutoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ArquivoMagneticoUpdate() As String
        Try
            ' Changes the description only; STATUS_ARQUIVO_MAGNETICO keeps its stored value.
            ArquivoMagneticoUpdate = "UPDATE  TB_ARQUIVO_MAGNETICO SET " &
                                     "DSC_ARQUIVO_MAGNETICO=@DSCARQUIVOMAGNETICO, DTA_ULT_ALTERACAO=GETDATE()" &
                                     " WHERE COD_ARQUIVO_MAGNETICO=@CODARQUIVOMAGNETICO AND COD_LOJA=@CODLOJA"
        Catch ex As Exception
            ArquivoMagneticoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function Atributo1Update() As String
        Try
            ' Updates the description and stamps the server date.
            Atributo1Update = "UPDATE TB_ATRIBUTO_1 SET " &
                            "DSC_ATRIBUTO_1 = @DSCATRIBUTO1, DTA_ULT_ALTERACAO=GETDATE() WHERE COD_ATRIBUTO_1 = @CODATRIBUTO1"

        Catch ex As Exception
            Atributo1Update = String.Empty
        End Try
    End Function

    Public Shared Function Atributo2Update() As String
        Try
            ' Same shape for TB_ATRIBUTO_2.
            Atributo2Update = "UPDATE TB_ATRIBUTO_2 SET " &
                            "DSC_ATRIBUTO_2 = @DSCATRIBUTO2, DTA_ULT_ALTERACAO=GETDATE() " &
                            "WHERE COD_ATRIBUTO_2 = @CODATRIBUTO2 "
        Catch ex As Exception
            Atributo2Update = String.Empty
        End Try
    End Function

    Public Shared Function BalancaUpdate() As String
        Try
            ' Updates a scale of one loja, including FLG_PADRAO, without changing the flag on
            ' other scales.
            BalancaUpdate = "UPDATE TB_BALANCA SET " & _
                            "DSC_BALANCA=@DSCBALANCA, " & _
                            "FLG_PADRAO = @FLGPADRAO, " & _
                            "DSC_AUXILIAR=@DSCAUXILIAR, " & _
                            "DTA_ULT_ALTERACAO=GETDATE() " & _
                            "WHERE COD_BALANCA=@CODBALANCA AND COD_LOJA=@CODLOJA"
        Catch ex As Exception
            BalancaUpdate = String.Empty
        End Try
    End Function

    Public Shared Function CFOPUpdate() As String
        Try
            ' COD_CFOP and IDE_CFOP are both match conditions, so the code itself cannot be
            ' changed here; the description, type and flag can.
            CFOPUpdate = "UPDATE TB_CFOP SET DSC_CFOP = @DSCCFOP, TIP_CFOP = @TIPCFOP, FLAG_CFOP =@FLAGCFOP, DTA_ULT_ALTERACAO=GETDATE() " &
                                    "WHERE COD_CFOP = @CODCFOP AND IDE_CFOP = @IDECFOP "

        Catch ex As Exception
            CFOPUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ClassificacaoFiscalUpdate() As String
        Try
            ' Renames a classification. Unlike ClassificacaoFiscalInsert, this text does not check
            ' whether the new description is already used.
            ClassificacaoFiscalUpdate = " UPDATE TB_CLASSIFICACAO SET " &
                                        " DSC_CLASSIFICACAO = @DSCCLASSIFICACAO, " &
                                        " DTA_ULT_ALTERACAO = GETDATE() " &
                                        " WHERE " &
                                        " COD_CLASSIFICACAO = @CODCLASSIFICACAO "

        Catch ex As Exception
            ClassificacaoFiscalUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ConsultaChequeUpdate() As String
        Try
            ' Updates the description and status for one loja's entry.
            ConsultaChequeUpdate = "UPDATE TB_CONSULTA_CHEQUE SET " &
                                    "DSC_CONSULTA_CHEQUE=@DSCCONSULTACHEQUE, " &
                                    " STATUS_CONSULTA_CHEQUE=@STATUSCONSULTACHEQUE, " &
                                    "DTA_ULT_ALTERACAO=GETDATE()" &
                                    " WHERE COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE AND COD_LOJA=@CODLOJA "

        Catch ex As Exception
            ConsultaChequeUpdate = String.Empty
        End Try
    End Function


    Public Shared Function DetalheProdutoUpdate() As String
        Try
            ' Rewrites description, status and observation together; UpdateDetalheProdutoSts
            ' changes the status alone.
            DetalheProdutoUpdate = "UPDATE  TB_PRODUTO_DETALHE SET " &
                                    "DSC_DETALHE=@DSCDETALHE, " &
                                    "STATUS_DETALHE=@STATUSDETALHE, " &
                                    "DSC_OBS1=@DSCOBS1, " &
                                    "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_DETALHE=@CODDETALHE "

        Catch ex As Exception
            DetalheProdutoUpdate = String.Empty
        End Try
    End Function
    Public Shared Function eCommerceUpdate() As String
        Try
            ' Updates description and status of one loja's e-commerce entry.
            eCommerceUpdate = " UPDATE " &
                              "       TB_ECOMMERCE_CONFIG " &
                              "    SET " &
                              "       DSC_ECOMMERCE = @DSCECOMMERCE, " &
                              "       STATUS_ECOMMERCE = @STATUSECOMMERCE, " &
                              "       DTA_ULT_ALTERACAO=GETDATE() " &
                              "    WHERE " &
                              "       COD_LOJA = @CODLOJA AND " &
                              "       COD_ECOMMERCE = @CODECOMMERCE "
        Catch ex As Exception
            eCommerceUpdate = String.Empty
        End Try
    End Function

    Public Shared Function EnderecoProdutoUpdate() As String
        Try
            ' Renames a product address.
            EnderecoProdutoUpdate = "UPDATE TB_ENDERECO_PRODUTO SET " &
                                    "DSC_ENDERECO_PRODUTO = @DSCENDERECOPRODUTO, " &
                                    "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_ENDERECO_PRODUTO = @CODENDERECOPRODUTO"
        Catch ex As Exception
            EnderecoProdutoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function GavetasUpdate() As String
        Try
            ' Renames a drawer entry.
            GavetasUpdate = "UPDATE TB_GAVETAS SET " &
                   "DSC_GAVETAS=@DSCGAVETAS,DTA_ULT_ALTERACAO=GETDATE() WHERE COD_GAVETAS=@CODGAVETAS "

        Catch ex As Exception
            GavetasUpdate = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorNFeUpdate() As String
        Try
            ' Matches on COD_NFE only and sets COD_LOJA from @CODLOJA, so every row with that code
            ' is moved to the bound loja.
            GerenciadorNFeUpdate = "UPDATE TB_NFE_CAD SET" &
                                   " DSC_NFE=@DSCNFE, STATUS_NFE=@STATUSNFE, " &
                                   "DSC_DESCRICAO=@DSCDESCRICAO, " &
                                   "DTA_ULT_ALTERACAO=GETDATE(), COD_LOJA=@CODLOJA" &
                                   " WHERE COD_NFE=@CODNFE "

        Catch ex As Exception
            GerenciadorNFeUpdate = String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorTEFUpdate() As String
        Try
            ' Matches on code and loja, so the loja of a TEF entry is kept.
            GerenciadorTEFUpdate = " UPDATE " & vbCrLf &
                                   "       TB_TEF " & vbCrLf &
                                   "    SET " & vbCrLf &
                                   "       DSC_TEF = @DSCTEF, " & vbCrLf &
                                   "       STATUS_TEF = @STATUSTEF, " & vbCrLf &
                                   "       DSC_DESCRICAO = @DSCDESCRICAO, " & vbCrLf &
                                   "       DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                                   "    WHERE " & vbCrLf &
                                   "       COD_TEF = @CODTEF AND " & vbCrLf &
                                   "       COD_LOJA = @CODLOJA " & vbCrLf & " " & vbCrLf

        Catch ex As Exception
            GerenciadorTEFUpdate = String.Empty
        End Try
    End Function

    Public Shared Function GrupoClienteUpdate() As String
        Try
            ' Renames a client group.
            GrupoClienteUpdate = "UPDATE TB_GRUPO SET " &
                  "DSC_GRUPO = @DSCGRUPO, " &
                  "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_GRUPO = @CODGRUPO"

        Catch ex As Exception
            GrupoClienteUpdate = String.Empty
        End Try
    End Function

    Public Shared Function GrupoComissaoUpdate() As String
        Try
            ' Renames a commission group.
            GrupoComissaoUpdate = "UPDATE TB_GRUPO_COMISSAO SET " &
                        "DSC_GRUPO_COMISSAO = @DSCGRUPOCOMISSAO, DTA_ULT_ALTERACAO=GETDATE() WHERE COD_GRUPO_COMISSAO = @CODGRUPOCOMISSAO"

        Catch ex As Exception
            GrupoComissaoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function GrupoProdutoUpdate() As String
        Try
            ' Renames a product group.
            GrupoProdutoUpdate = "UPDATE TB_GRUPO_PRODUTO SET " &
                             "DSC_GRUPO_PRODUTO = @DSCGRUPOPRODUTO, DTA_ULT_ALTERACAO=GETDATE() WHERE COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO"

        Catch ex As Exception
            GrupoProdutoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ICMSEntradaSaidaUpdate() As String
        Try
            ' Matches on code, IDE_INTER_ESTADUAL and loja, so all three values come from
            ' ICMSEntradaSaida. FLAG_INTER_ESTADUAL can be changed here.
            ICMSEntradaSaidaUpdate = "UPDATE TB_INTER_ESTADUAL SET DSC_INTER_ESTADUAL = @DSCINTERESTADUAL, PER_ALIQUOTA = @PERALIQUOTA, "
            ICMSEntradaSaidaUpdate = ICMSEntradaSaidaUpdate & "FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL, DTA_ULT_ALTERACAO=GETDATE()" &
                                     " WHERE COD_INTER_ESTADUAL = @CODINTERESTADUAL AND IDE_INTER_ESTADUAL = @IDEINTERESTADUAL AND COD_LOJA = @CODLOJA "

        Catch ex As Exception
            ICMSEntradaSaidaUpdate = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Despite the name, this is an insert-or-update keyed by loja, UF and PER_ORIGEM. For example,
    ''' for UF SP with PER_ORIGEM 12.00 the existing row gets the new PER_DESTINO; with 7.00 and no
    ''' such row, a new row is inserted.
    ''' </summary>
    Public Shared Function ICMSRelacionadoUpdate() As String
        Try
            ICMSRelacionadoUpdate = "IF EXISTS(SELECT PER_ORIGEM FROM TB_ICMS_RELACIONADO " &
                                    "          WHERE COD_LOJA=@CODLOJA AND " &
                                    "                UF=@UF AND" & vbCrLf &
                                    "                 PER_ORIGEM=@PERORIGEM)" & vbCrLf &
                                    "BEGIN "
            ' PER_ORIGEM is both set and matched on the same value, so in practice only
            ' PER_DESTINO and the date change.
            ICMSRelacionadoUpdate = ICMSRelacionadoUpdate & vbCrLf &
                                    "  UPDATE TB_ICMS_RELACIONADO SET " &
                                    "     PER_ORIGEM = @PERORIGEM, " &
                                    "     PER_DESTINO = @PERDESTINO, " &
                                    "     DTA_ULT_ALTERACAO=GETDATE() " &
                                    "  WHERE " &
                                    "     COD_LOJA = @CODLOJA AND " &
                                    "     UF = @UF AND" & vbCrLf &
                                    "     PER_ORIGEM=@PERORIGEM" & vbCrLf &
                                    "END " & vbCrLf &
                                    "ELSE " & vbCrLf &
                                    "BEGIN " & vbCrLf &
                                    "  INSERT INTO TB_ICMS_RELACIONADO " &
                                    "     (COD_LOJA, " &
                                    "    PER_ORIGEM, " &
                                    "    PER_DESTINO, " &
                                    "    UF, " &
                                    "    DTA_ULT_ALTERACAO) " &
                                    "  VALUES " &
                                    "     (@CODLOJA,  " &
                                    "    @PERORIGEM,  " &
                                    "    @PERDESTINO,  " &
                                    "    @UF,   " &
                                    "    GETDATE()) " & vbCrLf &
                                    "END " & vbCrLf

        Catch ex As Exception
            ICMSRelacionadoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ImpressorasChequeUpdate() As String
        Try
            ' Updates the descriptive columns of one loja's cheque printer.
            ImpressorasChequeUpdate = "UPDATE TB_IMPRESSORAS_CHEQUE SET " & _
                                         "DSC_IMPRESSORAS_CHEQUE = @DSCIMPRESSORASCHEQUE, " & _
                                         "DSC_COMPLEMENTO = @DSCCOMPLEMENTO, " & _
                                         "DSC_AUXILIAR = @DSCAUXILIAR, " & _
                                         "DTA_ULT_ALTERACAO=GETDATE() " & _
                                         "WHERE COD_IMPRESSORAS_CHEQUE = @CODIMPRESSORASCHEQUE AND COD_LOJA = @CODLOJA "


        Catch ex As Exception
            ImpressorasChequeUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ImpressorasFiscalUpdate() As String
        Try
            ' Same shape for fiscal printers.
            ImpressorasFiscalUpdate = "UPDATE TB_IMPRESSORAS_FISCAL SET " & _
                                         "DSC_IMPRESSORAS_FISCAL = @DSCIMPRESSORASFISCAL, " & _
                                         "DSC_COMPLEMENTO = @DSCCOMPLEMENTO, " & _
                                         "DSC_AUXILIAR = @DSCAUXILIAR, " & _
                                         "DTA_ULT_ALTERACAO=GETDATE() " & _
                                         "WHERE COD_IMPRESSORAS_FISCAL=@CODIMPRESSORASFISCAL AND COD_LOJA=@CODLOJA"


        Catch ex As Exception
            ImpressorasFiscalUpdate = String.Empty
        End Try
    End Function

    Public Shared Function LinhaProdutoUpdate() As String
        Try
            ' The only text here that writes PER_DESCONTO, so @PERDESCONTO must be bound.
            LinhaProdutoUpdate = "UPDATE TB_LINHA_PRODUTO SET " &
                                 "DSC_LINHA_PRODUTO = @DSCLINHAPRODUTO, " &
                                 "FLAG_DESCONTO = @FLAGDESCONTO, " &
                                 "PER_DESCONTO = @PERDESCONTO, " &
                                 "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_LINHA_PRODUTO=@CODLINHAPRODUTO "

        Catch ex As Exception
            LinhaProdutoUpdate = String.Empty
        End Try
    End Function
    Public Shared Function MilhagemPremiosUpdate() As String
        Try
            ' Updates the prize description and quantity.
            MilhagemPremiosUpdate = "UPDATE TB_MILHAGEM_PREMIO SET " &
                         "DSC_MILHAGEM_PREMIO = @DSCMILHAGEMPREMIO, " &
                         "QTD_MILHAGEM_PREMIO = @QTDMILHAGEMPREMIO, " &
                         "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO "

        Catch ex As Exception
            MilhagemPremiosUpdate = String.Empty
        End Try
    End Function


    Public Shared Function MotivoEstornoUpdate() As String
        Try
            ' Renames a reversal reason.
            MotivoEstornoUpdate = "UPDATE TB_MOTIVO_ESTORNO SET " &
                                " DSC_MOTIVO_ESTORNO = @DSCMOTIVOESTORNO, " &
                                " DTA_ULT_ALTERACAO=GETDATE() " &
                                " WHERE " &
                                " COD_MOTIVO_ESTORNO=@CODMOTIVOESTORNO "

        Catch ex As Exception
            MotivoEstornoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function OcorrenciaEstoqueUpdate() As String
        Try
            ' The type is a match condition, so the type of an occurrence cannot be changed here.
            OcorrenciaEstoqueUpdate = "UPDATE TB_OCORRENCIA_ESTOQUE SET " &
                                        "DSC_OCORRENCIA_ESTOQUE = @DSCOCORRENCIAESTOQUE, " &
                                        "FLAG_OPERACAO = @FLAGOPERACAO, " &
                                        "FLAG_PSICO = @FLAGPSICO, " &
                                        "DTA_ULT_ALTERACAO=GETDATE() " &
                                        "WHERE COD_OCORRENCIA_ESTOQUE = @CODOCORRENCIAESTOQUE" &
                                        " AND TIP_OCORRENCIA_ESTOQUE = @TIPOCORRENCIAESTOQUE"


        Catch ex As Exception
            OcorrenciaEstoqueUpdate = String.Empty
        End Try
    End Function

    Public Shared Function PBMUpdate() As String
        Try
            ' Updates the description and status of a PBM.
            PBMUpdate = "UPDATE TB_PBM SET " &
                        "DSC_PBM = @DSCPBM, " &
                        "STATUS_PBM = @STATUSPBM, " &
                        "DTA_ULT_ALTERACAO=GETDATE() " &
                        "WHERE COD_PBM = @CODPBM "

        Catch ex As Exception
            PBMUpdate = String.Empty
        End Try
    End Function

    Public Shared Function PlanoContasUpdate() As String
        Try
            ' Updates the account's descriptive columns.
            PlanoContasUpdate = "UPDATE TB_PLANO_CONTAS SET " &
                                "DSC_PLANO_CONTAS = @DSCPLANOCONTAS, " &
                                "DSC_COMPLEMENTO = @DSCCOMPLEMENTO, " &
                                "DSC_AUXILIAR= @DSCAUXILIAR, " &
                                "DTA_ULT_ALTERACAO=GETDATE() " &
                                "WHERE COD_PLANO_CONTAS = @CODPLANOCONTAS"

        Catch ex As Exception
            PlanoContasUpdate = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Stamps DTA_ULT_ALTERACAO on the loja's stock rows for every product in the classification,
    ''' then on the classification itself. No other column changes; only the dates are refreshed.
    ''' </summary>
    Public Shared Function ProdutoFiscal() As String
        Try
            ProdutoFiscal = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                            " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " COD_LOJA = @CODLOJA AND " & vbCrLf &
                            " COD_PRODUTO IN (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO " & _
                            "WHERE COD_CLASSIFICACAO = @CODCLASSIFICACAO)" & vbCrLf & _
                            " UPDATE TB_CLASSIFICACAO SET " & _
                            "DTA_ULT_ALTERACAO = GETDATE() WHERE COD_CLASSIFICACAO = @CODCLASSIFICACAO"
        Catch ex As Exception
            ProdutoFiscal = String.Empty
        End Try
    End Function

    Public Shared Function ProdutoFiscalCod() As String
        Try
            ' Stamps a single product's stock row for one loja.
            ProdutoFiscalCod = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                               " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                               " WHERE " & vbCrLf &
                               " COD_LOJA = @CODLOJA AND " & vbCrLf &
                               " COD_PRODUTO = @CODPRODUTO" & vbCrLf

        Catch ex As Exception
            ProdutoFiscalCod = String.Empty
        End Try
    End Function

    Public Shared Function ProdutoFiscalProd(ByVal sCodLoja As String, ByVal sCodProd As String, ByVal sCodClas As String) As String
        Try
            ' The product code is spliced in as a literal, while the loja and classification come
            ' from @CODLOJA and @CODCLASSIFICACAO. The two UPDATEs stamp the stock row and the
            ' classification in one batch.
            ProdutoFiscalProd = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                                " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " COD_LOJA = @CODLOJA AND " & vbCrLf &
                                " COD_PRODUTO ='" & SqlTexto(sCodProd) & "' " & vbCrLf &
                  " UPDATE TB_CLASSIFICACAO SET " & vbCrLf &
                  " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " COD_CLASSIFICACAO = @CODCLASSIFICACAO " & vbCrLf

        Catch ex As Exception
            ProdutoFiscalProd = String.Empty
        End Try
    End Function

    Public Shared Function SetorClientesUpdate() As String
        Try
            ' Renames a client sector.
            SetorClientesUpdate = "UPDATE TB_SETOR SET " &
                                 "DSC_SETOR = @DSCSETOR, " &
                                 "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_SETOR = @CODSETOR"
        Catch ex As Exception
            SetorClientesUpdate = String.Empty
        End Try
    End Function

    Public Shared Function SituacaoTribUpdate() As String
        Try
            ' Renames a tax situation.
            SituacaoTribUpdate = "UPDATE TB_SITUACAO SET " &
                                "DSC_SITUACAO  = @DSCSITUACAO, " &
                                "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_SITUACAO = @CODSITUACAO"

        Catch ex As Exception
            SituacaoTribUpdate = String.Empty
        End Try
    End Function

    Public Shared Function TipoDocumentoUpdate() As String
        Try
            ' Renames a document type.
            TipoDocumentoUpdate = "UPDATE TB_TIPO_DOCUMENTO SET " &
                                "DSC_TIPO_DOCUMENTO = @DSCTIPODOCUMENTO, DTA_ULT_ALTERACAO=GETDATE() WHERE COD_TIPO_DOCUMENTO = @CODTIPODOCUMENTO "

        Catch ex As Exception
            TipoDocumentoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function TipoLivroUpdate() As String
        Try
            ' Renames a book type.
            TipoLivroUpdate = "UPDATE TB_TIPO_LIVRO SET " &
                                "DSC_TIPO_LIVRO = @DSCTIPOLIVRO," &
                                " DTA_ULT_ALTERACAO=GETDATE() WHERE COD_TIPO_LIVRO = @CODTIPOLIVRO "

        Catch ex As Exception
            TipoLivroUpdate = String.Empty
        End Try
    End Function

    Public Shared Function TipoReceituarioUpdate() As String
        Try
            ' Also rewrites COD_LOJA and COD_USUARIO_SISTEMA with the bound values, matching by
            ' code alone.
            TipoReceituarioUpdate = "UPDATE TB_RECEITUARIO SET " &
                                "DSC_RECEITUARIO = @DSCRECEITUARIO, " &
                                "COD_LOJA = @CODLOJA, " &
                                "COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA," &
                                " DTA_ULT_ALTERACAO=GETDATE() " &
                                "WHERE COD_RECEITUARIO = @CODRECEITUARIO "

        Catch ex As Exception
            TipoReceituarioUpdate = String.Empty
        End Try
    End Function

    Public Shared Function TipoProdutoUpdate() As String
        Try
            ' Renames a product type.
            TipoProdutoUpdate = "UPDATE TB_TIPO_PRODUTO SET " &
                                "DSC_TIPO_PRODUTO = @DSCTIPOPRODUTO, " &
                                "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_TIPO_PRODUTO = @CODTIPOPRODUTO "

        Catch ex As Exception
            TipoProdutoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function TipoClienteUpdate() As String
        Try
            ' Renames a client type.
            TipoClienteUpdate = "UPDATE TB_TIPO_CLIENTE SET " &
                                "DSC_TIPO_CLIENTE = @DSCTIPOCLIENTE, DTA_ULT_ALTERACAO=GETDATE() WHERE COD_TIPO_CLIENTE = @CODTIPOCLIENTE"

        Catch ex As Exception
            TipoClienteUpdate = String.Empty
        End Try
    End Function

    Public Shared Function TipoFabricanteUpdate() As String
        Try
            ' Renames a row of TB_TIPO_FABRICANTE.
            TipoFabricanteUpdate = "UPDATE TB_TIPO_FABRICANTE SET " &
                            "DSC_TIPO_FABRICANTE = @DSCTIPOFABRICANTE, " &
                            "DTA_ULT_ALTERACAO=GETDATE() " &
                            "WHERE COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE"

        Catch ex As Exception
            TipoFabricanteUpdate = String.Empty
        End Try
    End Function

    Public Shared Function TributosUpdate() As String
        Try
            ' Renames a TB_TRIBUTACAO row.
            TributosUpdate = "UPDATE TB_TRIBUTACAO SET " &
                        "DSC_TRIBUTACAO = @DSCTRIBUTACAO, " &
                        "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_TRIBUTACAO = @CODTRIBUTACAO"

        Catch ex As Exception
            TributosUpdate = String.Empty
        End Try
    End Function

    Public Shared Function UnidadeProdutoUpdate() As String
        Try
            ' Renames a unit.
            UnidadeProdutoUpdate = "UPDATE TB_UNIDADE SET " &
                        "DSC_UNIDADE = @DSCUNIDADE, DTA_ULT_ALTERACAO=GETDATE() WHERE COD_UNIDADE = @CODUNIDADE"

        Catch ex As Exception
            UnidadeProdutoUpdate = String.Empty
        End Try
    End Function

    Public Shared Function UFUpdate() As String
        Try
            ' Renames a state; the UF code is the match key and does not change.
            UFUpdate = "UPDATE TB_UF SET DSC_UF = @DSCUF, " &
                       "DTA_ULT_ALTERACAO=GETDATE() WHERE UF = @UF"

        Catch ex As Exception
            UFUpdate = String.Empty
        End Try
    End Function

    Public Shared Function ViaAplicacaoUpdate() As String
        Try
            ' Renames an application route.
            ViaAplicacaoUpdate = "UPDATE TB_VIA_APLICACAO SET " &
                        "DSC_TB_VIA_APLICACAO = @DSCVIAAPLICACAO, " &
                        "DTA_ULT_ALTERACAO=GETDATE() WHERE COD_TB_VIA_APLICACAO = @CODVIAAPLICACAO"

        Catch ex As Exception
            ViaAplicacaoUpdate = String.Empty
        End Try
    End Function
    Public Shared Function UpdateDetalheProdutoSts() As String
        Try
            ' Changes only the status and date of one detail, leaving its description and
            ' observation as they are.
            UpdateDetalheProdutoSts = "UPDATE  TB_PRODUTO_DETALHE SET " &
                        "STATUS_DETALHE=@STATUSDETALHE, DTA_ULT_ALTERACAO=GETDATE() WHERE COD_DETALHE=@CODDETALHE "

        Catch ex As Exception
            UpdateDetalheProdutoSts = String.Empty
        End Try
    End Function

End Class
