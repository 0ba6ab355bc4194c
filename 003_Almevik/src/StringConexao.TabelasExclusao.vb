' Builds the T-SQL command text that deletes, inserts or upserts rows in SQL Server tables, with
' each Shared function returning one command string that the caller runs after binding the @-named
' parameters it references. Most statements take every value through parameters. LinhaPadraoDelete
' and PlanoContasDelete instead splice a caller argument or the current ProPublicas.sCodLoja into
' the text with single quotes doubled, so their output depends on values at call time. Inserts
' stamp DTA_ULT_ALTERACAO with the server clock through GETDATE(). MvaInsert and
' InserirDadosOperacao pick insert or update inside one IF NOT EXISTS batch, and each Try-wrapped
' method returns String.Empty if building its string throws.
Partial Public Class StringConexao

    Public Shared Function LinhaProdutoDelete() As String
        Try
            Return "DELETE TB_LINHA_PRODUTO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_LINHA_PRODUTO=@CODLINHAPRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function LinhaBloqDelete() As String
        Try
            Return "DELETE TB_LINHA_BLOQUEADA " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_LINHA_PRODUTO=@CODLINHAPRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns a two-statement batch. It deletes the TB_LINHA_PADRAO row for the bound line and the
    ''' given selection code, then removes the TB_PADRAO_SELECAO entry once no line refers to that
    ''' selection any more. Only the line code travels as a parameter. The selection code is written
    ''' into the text, so the returned string is valid only for the sCodSelecao passed in.
    ''' </summary>
    Public Shared Function LinhaPadraoDelete(sCodSelecao As String) As String
        Try
            ' Replace doubles each single quote so the value stays inside the T-SQL string
            ' literal. For example, D'A is written as 'D''A'. The result is built by assigning to
            ' the function name, so the next step can append to it.
            LinhaPadraoDelete = "DELETE TB_LINHA_PADRAO " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " COD_LINHA_PRODUTO=@CODLINHAPRODUTO" & vbNewLine &
                                " AND COD_SELECAO='" & Replace(sCodSelecao, "'", "''") & "'" & vbNewLine

            LinhaPadraoDelete += " IF (SELECT COUNT(*) FROM TB_LINHA_PADRAO WHERE COD_SELECAO = '" + Replace(sCodSelecao, "'", "''") + "') = 0" & vbNewLine &
                                 "  BEGIN" & vbNewLine &
                                 "     DELETE TB_PADRAO_SELECAO WHERE COD_SELECAO = '" + Replace(sCodSelecao, "'", "''") + "'" & vbNewLine &
                                 "  END"
        Catch ex As Exception
            ' Even after the function name has been assigned above, an exception here makes the
            ' caller receive String.Empty rather than a partly built batch.
            Return String.Empty
        End Try
    End Function

    Public Shared Function MilhagemPremiosDelete() As String
        Try
            Return "DELETE TB_MILHAGEM_PREMIO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function MotivoEstornoDelete() As String
        Try
            Return "DELETE  TB_MOTIVO_ESTORNO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_MOTIVO_ESTORNO=@CODMOTIVOESTORNO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function OcorrenciaEstoqueDelete() As String
        Try
            Return "DELETE TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_OCORRENCIA_ESTOQUE=@CODOCORRENCIAESTOQUE AND " & vbNewLine &
                   "TIP_OCORRENCIA_ESTOQUE=@TIPOCORRENCIAESTOQUE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function PBMDelete() As String
        Try
            Return "DELETE TB_PBM " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_PBM=@CODPBM AND " & vbNewLine &
                   "COD_LOJA=@CODLOJA"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function PlanoContasDelete() As String
        Try
            ' The DELETE ends with a space and the appended INSERT starts with one, so the two
            ' statements stay separated with no semicolon or newline between them.
            PlanoContasDelete = " DELETE " & vbNewLine &
                                 " TB_PLANO_CONTAS " & vbNewLine &
                                 " WHERE " & vbNewLine &
                                 " COD_PLANO_CONTAS=@CODPLANOCONTAS "

            ' Writes the deletion log row. The same code goes in from the parameter, together with
            ' the fixed values 'B' and 1, the fixed description and today's date. CAST(GETDATE()
            ' AS DATE) drops the time of day. The store code is read from ProPublicas.sCodLoja
            ' when this method runs, with quotes doubled, and is baked into the text. The string
            ' must be rebuilt if that value changes.
            PlanoContasDelete += " INSERT INTO TB_DELETADO( " & vbNewLine &
                                 " COD_DELETADO, " & vbNewLine &
                                 " FLG_DELETADO, " & vbNewLine &
                                 " IDE_SEQFIS, " & vbNewLine &
                                 " COD_LOJA, " & vbNewLine &
                                 " DSC_DELETADO, " & vbNewLine &
                                 " DTA_DELETADO) VALUES ( " & vbNewLine &
                                 " @CODPLANOCONTAS, " & vbNewLine &
                                 " 'B'," & vbNewLine &
                                 " 1," & vbNewLine &
                                 "'" & Replace(ProPublicas.sCodLoja, "'", "''") & "'," & vbNewLine &
                                 "'DELETADO TORLAFEN', " & vbNewLine &
                                 " CAST(GETDATE() AS DATE))"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function SetorClienteDelete() As String
        Try
            Return "DELETE TB_SETOR " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_SETOR=@CODSETOR"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function SituacaoTribDelete() As String
        Try
            Return "DELETE TB_SITUACAO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_SITUACAO=@CODSITUACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoClienteDelete() As String
        Try
            Return "DELETE TB_TIPO_CLIENTE " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_CLIENTE=@CODTIPOCLIENTE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoDocumentoDelete() As String
        Try
            Return "DELETE TB_TIPO_DOCUMENTO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoFabricanteDelete() As String
        Try
            Return "DELETE TB_TIPO_FABRICANTE " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_FABRICANTE=@CODTIPOFABRICANTE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoLivroDelete() As String
        Try
            Return "DELETE TB_TIPO_LIVRO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_LIVRO=@CODTIPOLIVRO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoReceituarioDelete() As String
        Try
            Return "DELETE TB_RECEITUARIO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_RECEITUARIO=@CODRECEITUARIO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoProdutoDelete() As String
        Try
            Return "DELETE TB_TIPO_PRODUTO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_PRODUTO=@CODTIPOPRODUTO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TributosDelete() As String
        Try
            Return "DELETE TB_TRIBUTACAO " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_TRIBUTACAO=@CODTRIBUTACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function UnidadeProdutoDelete() As String
        Try
            Return "DELETE TB_UNIDADE " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_UNIDADE=@CODUNIDADE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function UFDelete() As String
        Try
            Return "DELETE TB_UF " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "UF=@UF"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function ViaAplicacaoInjetavelDelete() As String
        Try
            Return "DELETE TB_VIA_APLICACAO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TB_VIA_APLICACAO=@CODVIAAPLICACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function AcompProdutoInsert() As String
        Try
            Return "INSERT INTO TB_ACOMP_PRODUTO " & vbNewLine &
                         "(COD_ACOMP_PRODUTO," & vbNewLine &
                         " DSC_ACOMP_PRODUTO, " & vbNewLine &
                         " FLAG_ACOMP, " & vbNewLine &
                         " COD_GRUPO_PRODUTO, " & vbNewLine &
                         " DTA_ULT_ALTERACAO) " & vbNewLine &
                          "VALUES " & vbNewLine &
                          "(@CODACOMPPRODUTO, " & vbNewLine &
                          " @DSCACOMPPRODUTO, " & vbNewLine &
                          " @FLAGACOMP, " & vbNewLine &
                          " @CODGRUPOPRODUTO, " & vbNewLine &
                          " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function ApresentaProdutoInsert() As String
        Try
            Return "INSERT INTO TB_APRESENTACAO " & vbNewLine &
                   "(COD_APRESENTACAO, " & vbNewLine &
                   " DSC_APRESENTACAO, " & vbNewLine &
                   " COD_GRUPO_PRODUTO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODAPRESENTACAO, " & vbNewLine &
                   " @DSCAPRESENTACAO, " & vbNewLine &
                   " @CODGRUPOPRODUTO, " & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function ArqMagneticaoInsert() As String
        Try
            Return "INSERT INTO TB_ARQUIVO_MAGNETICO " & vbNewLine &
                   "(COD_ARQUIVO_MAGNETICO, " & vbNewLine &
                   " DSC_ARQUIVO_MAGNETICO, " & vbNewLine &
                   " STATUS_ARQUIVO_MAGNETICO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO,  " & vbNewLine &
                   " COD_LOJA)" & vbNewLine &
                   " VALUES " & vbNewLine &
                   "(@CODARQUIVOMAGNETICO, " & vbNewLine &
                   " @DSCARQUIVOMAGNETICO, " & vbNewLine &
                   " @STATUSMAGNETICO, " & vbNewLine &
                   " GETDATE(), " & vbNewLine &
                   " @CODLOJA)"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Atributo1Insert() As String
        Try
            Return "INSERT INTO TB_ATRIBUTO_1 " & vbNewLine &
                   "(COD_ATRIBUTO_1, " & vbNewLine &
                   " DSC_ATRIBUTO_1, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODATRIBUTO1, " & vbNewLine &
                   " @DSCATRIBUTO1, " & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same shape as Atributo1Insert but for TB_ATRIBUTO_2, with parameters suffixed 2.
    ''' </summary>
    Public Shared Function Atributo2Insert() As String
        Try
            Return "INSERT INTO TB_ATRIBUTO_2 " & vbNewLine &
                   "(COD_ATRIBUTO_2, " & vbNewLine &
                   " DSC_ATRIBUTO_2, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODATRIBUTO2, " & vbNewLine &
                   " @DSCATRIBUTO2, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function BalancaInsert() As String
        Try
            Return "INSERT INTO TB_BALANCA " & vbNewLine &
                   "(COD_BALANCA, " & vbNewLine &
                   " DSC_BALANCA, " & vbNewLine &
                   " DSC_COMPLEMENTO, " & vbNewLine &
                   " DSC_AUXILIAR, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODBALANCA, " & vbNewLine &
                   " @DSCBALANCA, " & vbNewLine &
                   " @DSCCOMPLEMENTO, " & vbNewLine &
                   " @DSCAUXILIAR, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a CFOP with its type and flag. The leading space before INSERT is harmless.
    ''' </summary>
    Public Shared Function CFOPInsert() As String
        Try
            Return " INSERT INTO TB_CFOP " & vbNewLine &
                   "(COD_CFOP, " & vbNewLine &
                   " DSC_CFOP, " & vbNewLine &
                   " TIP_CFOP, " & vbNewLine &
                   " FLAG_CFOP," & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   " VALUES " & vbNewLine &
                   "(@CODCFOP, " & vbNewLine &
                   " @DSCCFOP, " & vbNewLine &
                   " @TIPCFOP, " & vbNewLine &
                   " @FLAGCFOP," & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a product detail row. Columns are listed two per line, in the same order as their
    ''' parameters in VALUES.
    ''' </summary>
    Public Shared Function DetalheProdutoInsert() As String
        Try
            Return "INSERT INTO TB_PRODUTO_DETALHE " & vbNewLine &
                   "(COD_DETALHE, DSC_DETALHE, " & vbNewLine &
                   " STATUS_DETALHE, DSC_OBS1, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODDETALHE, @DSCDETALHE, " & vbNewLine &
                   " @STATUSDETALHE, @DSCOBS1, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a product location with code and description. The modification date is set by the
    ''' server.
    ''' </summary>
    Public Shared Function EnderecoProdutoInsert() As String
        Try
            Return " INSERT INTO TB_ENDERECO_PRODUTO " & vbNewLine &
                   "(COD_ENDERECO_PRODUTO," & vbNewLine &
                   " DSC_ENDERECO_PRODUTO," & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   " VALUES " & vbNewLine &
                   "(@CODENDERECOPRODUTO," & vbNewLine &
                   " @DSCENDERECOPRODUTO," & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a drawer record with code and description.
    ''' </summary>
    Public Shared Function GavetasInsert() As String
        Try
            Return " INSERT INTO TB_GAVETAS " & vbNewLine &
                   "(COD_GAVETAS, " & vbNewLine &
                   " DSC_GAVETAS, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   " VALUES " & vbNewLine &
                   "(@CODGAVETAS, " & vbNewLine &
                   " @DSCGAVETAS, " & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorTEFInsert() As String
        Try
            Return " INSERT INTO TB_TEF " & vbNewLine &
                   "(COD_TEF, DSC_TEF, " & vbNewLine &
                   " STATUS_TEF, COD_LOJA, " & vbNewLine &
                   " DSC_DESCRICAO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODTEF, @DSCTEF, " & vbNewLine &
                   " @STATUSTEF, @CODLOJA, " & vbNewLine &
                   " @DSCDESCRICAO, " & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a commission group with code and description.
    ''' </summary>
    Public Shared Function GrupoComissaoInsert() As String
        Try
            Return " INSERT INTO TB_GRUPO_COMISSAO " & vbNewLine &
                   "(COD_GRUPO_COMISSAO, " & vbNewLine &
                   " DSC_GRUPO_COMISSAO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODGRUPOCOMISSAO, " & vbNewLine &
                   " @DSCGRUPOCOMISSAO, " & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts into TB_GRUPO, the customer group table, which is separate from TB_GRUPO_PRODUTO
    ''' used by GrupoProdutoInsert.
    ''' </summary>
    Public Shared Function GrupoClienteInsert() As String
        Try
            Return " INSERT INTO TB_GRUPO " & vbNewLine &
                   "(COD_GRUPO, " & vbNewLine &
                   " DSC_GRUPO," & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   " VALUES " & vbNewLine &
                   "(@CODGRUPO," & vbNewLine &
                   " @DSCGRUPO," & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function GrupoProdutoInsert() As String
        Try
            Return "INSERT INTO TB_GRUPO_PRODUTO" & vbNewLine &
                   "(COD_GRUPO_PRODUTO, " & vbNewLine &
                   " DSC_GRUPO_PRODUTO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   " VALUES " & vbNewLine &
                   "(@CODGRUPOPRODUTO, " & vbNewLine &
                   " @DSCGRUPOPRODUTO, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function ICMSEntradaSaidaInsert() As String
        Try
            Return "INSERT INTO TB_INTER_ESTADUAL " & vbNewLine &
                   "(COD_INTER_ESTADUAL," & vbNewLine &
                   " DSC_INTER_ESTADUAL," & vbNewLine &
                   " PER_ALIQUOTA," & vbNewLine &
                   " FLAG_INTER_ESTADUAL," & vbNewLine &
                   " COD_LOJA, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODINTERESTADUAL," & vbNewLine &
                   " @DSCINTERESTADUAL," & vbNewLine &
                   " @PERALIQUOTA," & vbNewLine &
                   " @FLAGINTERESTADUAL, " & vbNewLine &
                   " @CODLOJA, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a cheque printer for one store, using the same complement and auxiliary parameter
    ''' names as the scale and fiscal printer inserts.
    ''' </summary>
    Public Shared Function ImpressorasChequeInsert() As String
        Try
            Return "INSERT INTO TB_IMPRESSORAS_CHEQUE " & vbNewLine &
                   "(COD_IMPRESSORAS_CHEQUE, " & vbNewLine &
                   " DSC_IMPRESSORAS_CHEQUE, " & vbNewLine &
                   " DSC_COMPLEMENTO, " & vbNewLine &
                   " DSC_AUXILIAR, " & vbNewLine &
                   " COD_LOJA, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODIMPRESSORASCHEQUE, " & vbNewLine &
                   " @DSCIMPRESSORASCHEQUE, " & vbNewLine &
                   " @DSCCOMPLEMENTO, " & vbNewLine &
                   " @DSCAUXILIAR, " & vbNewLine &
                   " @CODLOJA, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a fiscal printer for one store. The column list and parameter order mirror
    ''' ImpressorasChequeInsert.
    ''' </summary>
    Public Shared Function ImpressorasFiscalInsert() As String
        Try
            Return "INSERT INTO TB_IMPRESSORAS_FISCAL " & vbNewLine &
                   "(COD_IMPRESSORAS_FISCAL, " & vbNewLine &
                   " DSC_IMPRESSORAS_FISCAL, " & vbNewLine &
                   " DSC_COMPLEMENTO, " & vbNewLine &
                   " DSC_AUXILIAR, " & vbNewLine &
                   " COD_LOJA, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODIMPRESSORASFISCAL, " & vbNewLine &
                   " @DSCIMPRESSORASFISCAL, " & vbNewLine &
                   " @DSCCOMPLEMENTO, " & vbNewLine &
                   " @DSCAUXILIAR, " & vbNewLine &
                   " @CODLOJA, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns an upsert batch for one product's tax data, with no Try block around it. The seven
    ''' values classification, operation-type flag, operation flag, CGCPF flag, state flag, store
    ''' and product identify the row. A new key inserts all thirteen columns, and an existing key
    ''' has its six tax fields overwritten.
    ''' </summary>
    Public Shared Function InserirDadosOperacao() As String
        Dim sSQL As String

        ' The existence test and the UPDATE's WHERE clause must list the same seven key columns.
        ' If they drifted apart, a row could be found but not updated, or updated without being
        ' matched. For example, a second call with the same key and a new @PERTRIBUTACAO takes the
        ' ELSE branch and replaces the rate. The key columns are never changed by the update.
        sSQL = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_DADOS_OPERACAO   " & vbNewLine &
               "  								 WHERE   " & vbNewLine &
               "    								 COD_CLASSIFICACAO = @CODCLASSIFICACAO AND   " & vbNewLine &
               "    								 FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND   " & vbNewLine &
               "    								 FLG_OPERACAO = @FLGOPERACAO AND   " & vbNewLine &
               "    								 FLG_CGCPF = @FLGCGCPF AND   " & vbNewLine &
               "  								    FLG_ESTADO = @FLGESTADO AND   " & vbNewLine &
               "    								 COD_LOJA = @CODLOJA AND   " & vbNewLine &
               "    								 COD_PRODUTO = @CODPRODUTO)  " & vbNewLine &
               "  BEGIN  " & vbNewLine &
               "  		INSERT INTO TB_DADOS_OPERACAO(   " & vbNewLine &
               "   			COD_CLASSIFICACAO,   " & vbNewLine &
               "   			COD_TRIBUTACAO,   " & vbNewLine &
               "   			COD_SITUACAO,   " & vbNewLine &
               "   			FLG_TIPO_OPERACAO,   " & vbNewLine &
               "   			FLG_OPERACAO,   " & vbNewLine &
               "   			PER_TRIBUTACAO,   " & vbNewLine &
               "   			FLG_CGCPF,   " & vbNewLine &
               "  			   FLG_ESTADO,  " & vbNewLine &
               "   			COD_LOJA,   " & vbNewLine &
               "   			COD_PRODUTO, " & vbNewLine &
               "            IDE_CFOP, " & vbNewLine &
               "            PER_DESONERADO, " & vbNewLine &
               "            FLG_DESONERADO)   " & vbNewLine &
               "   			VALUES(   " & vbNewLine &
               "   			@CODCLASSIFICACAO,   " & vbNewLine &
               "   			@CODTRIBUTACAO,   " & vbNewLine &
               "   			@CODSITUACAO,   " & vbNewLine &
               "   			@FLGTIPOOPERACAO,   " & vbNewLine &
               "   			@FLGOPERACAO,   " & vbNewLine &
               "   			@PERTRIBUTACAO,   " & vbNewLine &
               "   			@FLGCGCPF,  " & vbNewLine &
               "  			   @FLGESTADO,   " & vbNewLine &
               "   			@CODLOJA,   " & vbNewLine &
               "   			@CODPRODUTO, " & vbNewLine &
               "            @IDECFOP, " & vbNewLine &
               "            @PERDESONERADO, " & vbNewLine &
               "            @FLGDESONERADO)  " & vbNewLine &
               "  END  " & vbNewLine &
               "  ELSE  " & vbNewLine &
               "  BEGIN  " & vbNewLine &
               "  		UPDATE TB_DADOS_OPERACAO SET    " & vbNewLine &
               "    			   PER_TRIBUTACAO =  @PERTRIBUTACAO,  " & vbNewLine &
               "  			      COD_TRIBUTACAO = @CODTRIBUTACAO,   " & vbNewLine &
               "    			   COD_SITUACAO = @CODSITUACAO,  " & vbNewLine &
               "               IDE_CFOP = @IDECFOP, " & vbNewLine &
               "               PER_DESONERADO = @PERDESONERADO, " & vbNewLine &
               "               FLG_DESONERADO = @FLGDESONERADO " & vbNewLine &
               "  			      WHERE   " & vbNewLine &
               "    			   COD_CLASSIFICACAO = @CODCLASSIFICACAO And   " & vbNewLine &
               "    		 	   FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO And   " & vbNewLine &
               "    			   FLG_OPERACAO = @FLGOPERACAO And   " & vbNewLine &
               "    			   FLG_CGCPF = @FLGCGCPF And   " & vbNewLine &
               "  			      FLG_ESTADO = @FLGESTADO And   " & vbNewLine &
               "    			   COD_LOJA = @CODLOJA And   " & vbNewLine &
               "    			   COD_PRODUTO = @CODPRODUTO " & vbNewLine &
               "  END " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function LinhaProdutoInsert() As String
        Try
            Return "INSERT INTO TB_LINHA_PRODUTO " & vbNewLine &
                   "(COD_LINHA_PRODUTO, " & vbNewLine &
                   " DSC_LINHA_PRODUTO, " & vbNewLine &
                   " FLAG_DESCONTO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODLINHAPRODUTO, " & vbNewLine &
                   " @DSCLINHAPRODUTO, " & vbNewLine &
                   " @FLAGDESCONTO, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function MilhagemPremioInsert() As String
        Try
            Return "INSERT INTO TB_MILHAGEM_PREMIO " & vbNewLine &
                   "(COD_MILHAGEM_PREMIO, " & vbNewLine &
                   " DSC_MILHAGEM_PREMIO, " & vbNewLine &
                   " QTD_MILHAGEM_PREMIO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODMILHAGEMPREMIO, " & vbNewLine &
                   " @DSCMILHAGEMPREMIO, " & vbNewLine &
                   " @QTDMILHAGEMPREMIO, " & vbNewLine &
                   " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function MotivoEstornoInsert() As String
        Try
            Return "INSERT INTO TB_MOTIVO_ESTORNO " & vbNewLine &
                   "(COD_MOTIVO_ESTORNO, " & vbNewLine &
                   " DSC_MOTIVO_ESTORNO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   "VALUES " & vbNewLine &
                   "(@CODMOTIVOESTORNO, " & vbNewLine &
                   " @DSCMOTIVOESTORNO, " & vbNewLine &
                   " GETDATE())"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function MvaInsert() As String
        Dim sSQL As String = " IF Not EXISTS(SELECT COD_MVA FROM TB_MVA WHERE COD_MVA = @CODMVA And COD_LOJA = @CODLOJA) " & vbNewLine &
                             " BEGIN " & vbNewLine

        ' Insert branch, taken when no row exists for this code in this store. It is the only
        ' branch that writes COD_LOJA and DTA_ULT_ALTERACAO.
        sSQL += " INSERT INTO TB_MVA( " & vbNewLine &
                " COD_MVA, " & vbNewLine &
                " DSC_MVA, " & vbNewLine &
                " PER_ESTADUAL, " & vbNewLine &
                " PER_INTER_ESTADUAL, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " DTA_ULT_ALTERACAO) " & vbNewLine &
                " VALUES( " & vbNewLine &
                " @CODMVA, " & vbNewLine &
                " @DSCMVA, " & vbNewLine &
                " @PERESTADUAL, " & vbNewLine &
                " @PERINTERESTADUAL, " & vbNewLine &
                " @CODLOJA, " & vbNewLine &
                " GETDATE()) " & vbNewLine

        ' Closes the insert block and opens the branch that runs when the code already exists for
        ' the store.
        sSQL += " END " & vbNewLine &
                " ELSE " & vbNewLine &
                " BEGIN " & vbNewLine

        ' Overwrites description and both percentages for the matching code and store.
        ' DTA_ULT_ALTERACAO is not part of this SET, so it keeps the value from the insert.
        sSQL += " UPDATE TB_MVA SET " & vbNewLine &
                " DSC_MVA = @DSCMVA, " & vbNewLine &
                " PER_ESTADUAL = @PERESTADUAL, " & vbNewLine &
                " PER_INTER_ESTADUAL = @PERINTERESTADUAL " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_MVA = @CODMVA And " & vbNewLine &
                " COD_LOJA = @CODLOJA " & vbNewLine

        ' Closes the ELSE block. Without it the BEGIN appended above stays open.
        sSQL += " END " & vbNewLine

        Return sSQL
    End Function

End Class
