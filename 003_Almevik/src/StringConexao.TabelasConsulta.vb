' Builds the SQL text the rest of the program runs: each shared function returns one complete
' statement as a string. The statements are SELECTs that list or look up rows and UPDATEs that
' rewrite one row and set DTA_ULT_ALTERACAO from GETDATE(). Parameter-free SELECTs return a whole
' table, sorted by description except in one case. Other statements use @-named placeholders, so
' the caller must bind a value for every name in the text before running it. Two functions instead
' embed their values as quoted literals. Every function builds the string inside Try and returns
' String.Empty if building it throws, and each call builds a new string.
Partial Public Class StringConexao

    Public Shared Function PesqCODDetalheProd() As String
        Try
            Return " SELECT " & vbCrLf & _
                  " COD_DETALHE, " & vbCrLf & _
                  " DSC_DETALHE, " & vbCrLf & _
                  " STATUS_DETALHE, " & vbCrLf & _
                  " DSC_OBS1, " & vbCrLf & _
                  " DTA_ULT_ALTERACAO " & vbCrLf & _
                  " FROM TB_PRODUTO_DETALHE " & vbCrLf & _
                  " WHERE COD_DETALHE=@CODDETALHE AND" & vbCrLf & _
                  " STATUS_DETALHE=@STATUSDETALHE"
        Catch ex As Exception
            ' The exception is discarded, so an empty string is the only sign of failure a caller
            ' receives from any function here.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists every TB_PLANO_CONTAS row with no filter, ordered by DSC_PLANO_CONTAS, and includes
    ''' DTA_ULT_ALTERACAO along with the description columns.
    ''' </summary>
    Public Shared Function PlanodeContas() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_PLANO_CONTAS, " & vbCrLf & _
                    " DSC_PLANO_CONTAS, " & vbCrLf & _
                    " DSC_COMPLEMENTO, " & vbCrLf & _
                    " DSC_AUXILIAR, " & vbCrLf & _
                    " DTA_ULT_ALTERACAO  " & vbCrLf & _
                    " FROM TB_PLANO_CONTAS " & vbCrLf & _
                    " ORDER BY DSC_PLANO_CONTAS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns all TB_OCORRENCIA_ESTOQUE rows with their type and both flag columns, sorted by
    ''' description. The query applies no filter on type or flags.
    ''' </summary>
    Public Shared Function OcorrenciaEstoque() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " COD_OCORRENCIA_ESTOQUE, " & vbCrLf & _
                   " DSC_OCORRENCIA_ESTOQUE, " & vbCrLf & _
                   " TIP_OCORRENCIA_ESTOQUE, " & vbCrLf & _
                   " FLAG_PSICO, " & vbCrLf & _
                   " FLAG_OPERACAO " & vbCrLf & _
                   " FROM TB_OCORRENCIA_ESTOQUE " & vbCrLf & _
                   " ORDER BY DSC_OCORRENCIA_ESTOQUE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Fetches the TB_OPERACAO_FISCAL rows for one classification code and one operation
    ''' description, adding description columns from TB_CFOP, TB_TIPO_OPERACAO, TB_ORIGEM,
    ''' TB_TRIBUTACAO, TB_SITUACAO and TB_MVA. The joins are LEFT OUTER, so an operation with no
    ''' matching lookup row is still returned with that description NULL; an inner join would drop
    ''' it. TB_TIPO_OPERACAO is matched on flg_tipo_operacao rather than on a COD_ column.
    ''' </summary>
    Public Shared Function Operacao_Fiscal(sCodClassificacao As String, sDscOperacao As String) As String
        Try
            ' Both arguments are placed in the text as quoted literals, and Replace doubles every
            ' single quote so the value stays inside its literal. For example, D'AGUA becomes
            ' 'D''AGUA', which SQL reads back as D'AGUA. The statement ends with a line break and
            ' has no ORDER BY.
            Return " SELECT " & vbCrLf & _
                   " TB_CFOP.COD_CFOP, " & vbCrLf & _
                   " TB_CFOP.DSC_CFOP, " & vbCrLf & _
                   " TB_TIPO_OPERACAO.DSC_TIPO_OPERACAO, " & vbCrLf & _
                   " TB_ORIGEM.DSC_ORIGEM, " & vbCrLf & _
                   " TB_TRIBUTACAO.DSC_TRIBUTACAO, " & vbCrLf & _
                   " TB_SITUACAO.DSC_SITUACAO, " & vbCrLf & _
                   " TB_MVA.DSC_MVA, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_PRINCIPAL, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.PER_TRIBUTACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.PER_SITUACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.VLR_IPI " & vbCrLf & _
                   " FROM TB_OPERACAO_FISCAL " & vbCrLf & _
                   " LEFT OUTER JOIN TB_CFOP on " & vbCrLf & _
                   " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
                   " LEFT OUTER JOIN  TB_TIPO_OPERACAO on " & vbCrLf & _
                   " TB_TIPO_OPERACAO.COD_TIPO_OPERACAO = TB_OPERACAO_FISCAL.flg_tipo_operacao " & vbCrLf & _
                   " LEFT OUTER JOIN TB_ORIGEM on " & vbCrLf & _
                   " TB_ORIGEM.COD_ORIGEM = TB_OPERACAO_FISCAL.COD_ORIGEM " & vbCrLf & _
                   " LEFT OUTER JOIN TB_TRIBUTACAO on " & vbCrLf & _
                   " TB_TRIBUTACAO.COD_TRIBUTACAO = TB_OPERACAO_FISCAL.COD_TRIBUTACAO " & vbCrLf & _
                   " LEFT OUTER JOIN TB_SITUACAO on " & vbCrLf & _
                   " TB_SITUACAO.COD_SITUACAO = TB_OPERACAO_FISCAL.COD_SITUACAO " & vbCrLf & _
                   " LEFT OUTER JOIN TB_MVA on " & vbCrLf & _
                   " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & Replace(sCodClassificacao, "'", "''") & "' AND " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.DSC_OPERACAO = '" & Replace(sDscOperacao, "'", "''") & "' " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists DSC_OPERACAO from every TB_OPERACAO_FISCAL row without DISTINCT, so a description
    ''' stored on several rows appears once for each of those rows.
    ''' </summary>
    Public Shared Function SelectOperacao() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " DSC_OPERACAO " & vbCrLf & _
                   " FROM TB_OPERACAO_FISCAL " & vbCrLf & _
                   " ORDER BY DSC_OPERACAO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a two-column code and description list sorted by description. SituacaoTributaria,
    ''' Tributos, TipoCliente, TipoFornecedor, TipoOperacao, TipoProduto and UnidadeProduto below
    ''' have the same shape and differ only in table and column names.
    ''' </summary>
    Public Shared Function SetorClientes() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_SETOR, " & vbCrLf & _
                    " DSC_SETOR " & vbCrLf & _
                    " FROM TB_SETOR " & vbCrLf & _
                    " ORDER BY DSC_SETOR"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function SituacaoTributaria() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_SITUACAO, " & vbCrLf & _
                    " DSC_SITUACAO " & vbCrLf & _
                    " FROM TB_SITUACAO " & vbCrLf & _
                    " ORDER BY DSC_SITUACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Tributos() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_TRIBUTACAO, " & vbCrLf & _
                    " DSC_TRIBUTACAO " & vbCrLf & _
                    " FROM TB_TRIBUTACAO " & vbCrLf & _
                    " ORDER BY DSC_TRIBUTACAO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function TipoCliente() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_TIPO_CLIENTE, " & vbCrLf & _
                    " DSC_TIPO_CLIENTE " & vbCrLf & _
                    " FROM TB_TIPO_CLIENTE " & vbCrLf & _
                    " ORDER BY DSC_TIPO_CLIENTE "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Unlike the neighbouring lists this query has no ORDER BY, so the database may return
    ''' TB_TIPO_DOCUMENTO rows in any order, and a stable order must come from the caller.
    ''' </summary>
    Public Shared Function TipoDocumento() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_TIPO_DOCUMENTO,       " & vbCrLf & _
                    " DSC_TIPO_DOCUMENTO        " & vbCrLf & _
                    " FROM TB_TIPO_DOCUMENTO    "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function TipoFornecedor() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_TIPO_FABRICANTE, " & vbCrLf & _
                    " DSC_TIPO_FABRICANTE " & vbCrLf & _
                    " FROM TB_TIPO_FABRICANTE " & vbCrLf & _
                    " ORDER BY DSC_TIPO_FABRICANTE "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns DTA_ULT_ALTERACAO as a third column after code and description, as TipoReceituario,
    ''' ViaAplicacao and MotivoEstorno below also do.
    ''' </summary>
    Public Shared Function TipoLivro() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " COD_TIPO_LIVRO, " & vbCrLf & _
                   " DSC_TIPO_LIVRO , " & vbCrLf & _
                   " DTA_ULT_ALTERACAO  " & vbCrLf & _
                   " FROM TB_TIPO_LIVRO " & vbCrLf & _
                   " ORDER BY DSC_TIPO_LIVRO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function TipoReceituario() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " COD_RECEITUARIO, " & vbCrLf & _
                   " DSC_RECEITUARIO, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO  " & vbCrLf & _
                   " FROM TB_RECEITUARIO " & vbCrLf & _
                   " ORDER BY DSC_RECEITUARIO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function TipoOperacao() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " COD_TIPO_OPERACAO, " & vbCrLf & _
                   " DSC_TIPO_OPERACAO " & vbCrLf & _
                   " FROM TB_TIPO_OPERACAO " & vbCrLf & _
                   " ORDER BY DSC_TIPO_OPERACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function TipoProduto() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_TIPO_PRODUTO, " & vbCrLf & _
                    " DSC_TIPO_PRODUTO " & vbCrLf & _
                    " FROM TB_TIPO_PRODUTO " & vbCrLf & _
                    " ORDER BY DSC_TIPO_PRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function UnidadeProduto() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " COD_UNIDADE, " & vbCrLf & _
                    " DSC_UNIDADE " & vbCrLf & _
                    " FROM TB_UNIDADE " & vbCrLf & _
                    " ORDER BY DSC_UNIDADE "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The key column here is UF itself rather than a COD_ column, so readers must use that name.
    ''' </summary>
    Public Shared Function UnidadesFederecao() As String
        Try
            Return " SELECT " & vbCrLf & _
                    " UF, " & vbCrLf & _
                    " DSC_UF " & vbCrLf & _
                    " FROM TB_UF " & vbCrLf & _
                    " ORDER BY DSC_UF "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The column names carry the TB_ prefix (COD_TB_VIA_APLICACAO, DSC_TB_VIA_APLICACAO), and
    ''' callers must read them under exactly those names.
    ''' </summary>
    Public Shared Function ViaAplicacao() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " COD_TB_VIA_APLICACAO, " & vbCrLf & _
                   " DSC_TB_VIA_APLICACAO, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO  " & vbCrLf & _
                   " FROM TB_VIA_APLICACAO " & vbCrLf & _
                   " ORDER BY DSC_TB_VIA_APLICACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists the rows that MotivoEstornoUpdate at the end of this class rewrites, sorted by
    ''' description.
    ''' </summary>
    Public Shared Function MotivoEstorno() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " COD_MOTIVO_ESTORNO, " & vbCrLf & _
                   " DSC_MOTIVO_ESTORNO, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO  " & vbCrLf & _
                   " FROM TB_MOTIVO_ESTORNO " & vbCrLf & _
                   " ORDER BY DSC_MOTIVO_ESTORNO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the TB_OPERACAO_FISCAL rows for one classification whose FLG_PRINCIPAL is 'S' and
    ''' whose COD_LOJA matches the current store code. Each row carries its DSC_OPERACAO and
    ''' FLG_TIPO_OPERACAO.
    ''' </summary>
    Public Shared Function VerificaPrincipal(sCodClassificacao As String) As String
        Try
            ' ProPublicas.sCodLoja is read when the string is built, so the text holds the value
            ' that member has at that moment. Later changes to it do not affect a string already
            ' built. Both values have their single quotes doubled, as in Operacao_Fiscal.
            Return " SELECT " & vbCrLf & _
                   " FLG_PRINCIPAL, " & vbCrLf & _
                   " COD_CLASSIFICACAO , " & vbCrLf & _
                   " DSC_OPERACAO , " & vbCrLf & _
                   " FLG_TIPO_OPERACAO " & vbCrLf & _
                   " FROM TB_OPERACAO_FISCAL " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_CLASSIFICACAO = '" & Replace(sCodClassificacao, "'", "''") & "' AND " & vbCrLf & _
                   " FLG_PRINCIPAL = 'S' AND " & vbCrLf & _
                   " COD_LOJA = '" & Replace(ProPublicas.sCodLoja, "'", "''") & "' "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function SelectLinha() As String
        Try
            Return " SELECT " & vbCrLf & _
                   " COD_LINHA_PRODUTO, " & vbCrLf & _
                   " DSC_LINHA_PRODUTO, " & vbCrLf & _
                   " FLAG_DESCONTO, " & vbCrLf & _
                   " ISNULL(PER_DESCONTO,0) AS PER_DESCONTO, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO " & vbCrLf & _
                   " FROM TB_LINHA_PRODUTO " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_LINHA_PRODUTO = @CODLINHAPRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function AcompanhamentoUpdate() As String
        Try
            Return "UPDATE  TB_ACOMP_PRODUTO SET " & vbCrLf & _
                    "DSC_ACOMP_PRODUTO=@DSCACOMPPRODUTO, " & vbCrLf & _
                    "FLAG_ACOMP=@FLAGACOMP, " & vbCrLf & _
                    "COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_ACOMP_PRODUTO=@CODACOMPPRODUTO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Here the group code is part of the WHERE clause, so a row changes only when both the
    ''' presentation code and the group match. With a wrong group the UPDATE affects zero rows and
    ''' raises no error.
    ''' </summary>
    Public Shared Function ApresentaProdutoUpdate() As String
        Try
            Return "UPDATE  TB_APRESENTACAO SET " & vbCrLf & _
                    "DSC_APRESENTACAO=@DSCAPRESENTACAO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_APRESENTACAO=@CODAPRESENTACAO AND " & vbCrLf & _
                    "COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function ArquivoMagneticoUpdate() As String
        Try
            Return "UPDATE  TB_ARQUIVO_MAGNETICO SET " & vbCrLf & _
                    "DSC_ARQUIVO_MAGNETICO=@DSCARQUIVOMAGNETICO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_ARQUIVO_MAGNETICO=@CODARQUIVOMAGNETICO AND " & vbCrLf & _
                    "COD_LOJA=@CODLOJA"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#Region "Atributos"
    Public Shared Function Atributo1Update() As String
        Try
            Return "UPDATE TB_ATRIBUTO_1 SET " & vbCrLf & _
                    "DSC_ATRIBUTO_1 = @DSCATRIBUTO1, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_ATRIBUTO_1 = @CODATRIBUTO1"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Atributo2Update() As String
        Try
            Return "UPDATE TB_ATRIBUTO_2 SET " & vbCrLf & _
                    "DSC_ATRIBUTO_2 = @DSCATRIBUTO2, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_ATRIBUTO_2 = @CODATRIBUTO2 "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region
    ''' <summary>
    ''' SET is followed directly by the line break with no space, so vbCrLf is the only thing
    ''' separating SET from DSC_BALANCA. Removing the line breaks in these strings without adding
    ''' spaces would join tokens together.
    ''' </summary>
    Public Shared Function BalancaUpdate() As String
        Try
            Return "UPDATE TB_BALANCA SET" & vbCrLf & _
                    "DSC_BALANCA=@DSCBALANCA, " & vbCrLf & _
                    "DSC_COMPLEMENTO=@DSCCOMPLEMENTO, " & vbCrLf & _
                    "DSC_AUXILIAR=@DSCAUXILIAR, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_BALANCA=@CODBALANCA AND " & vbCrLf & _
                    "COD_LOJA=@CODLOJA"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Matches on both COD_CFOP and IDE_CFOP, so the caller must supply the pair. Operacao_Fiscal
    ''' joins TB_CFOP through IDE_CFOP.
    ''' </summary>
    Public Shared Function CFOPUpdate() As String
        Try
            Return "UPDATE TB_CFOP SET " & vbCrLf & _
                    "DSC_CFOP = @DSCCFOP, " & vbCrLf & _
                    "TIP_CFOP = @TIPCFOP, " & vbCrLf & _
                    "FLAG_CFOP =@FLAGCFOP, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_CFOP = @CODCFOP AND " & vbCrLf & _
                    "IDE_CFOP = @IDECFOP "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' COD_CLASSIFICACAO, the key used here, is the same column that Operacao_Fiscal and
    ''' VerificaPrincipal filter TB_OPERACAO_FISCAL by.
    ''' </summary>
    Public Shared Function ClassificacaoFiscalUpdate() As String
        Try
            Return " UPDATE TB_CLASSIFICACAO SET " & vbCrLf & _
                   " DSC_CLASSIFICACAO = @DSCCLASSIFICACAO, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_CLASSIFICACAO = @CODCLASSIFICACAO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Writes description and status together, so both placeholders must be bound even when only
    ''' one value changes.
    ''' </summary>
    Public Shared Function ConsultaChequeUpdate() As String
        Try
            Return "UPDATE TB_CONSULTA_CHEQUE SET " & vbCrLf & _
                    "DSC_CONSULTA_CHEQUE=@DSCCONSULTACHEQUE,  " & vbCrLf & _
                    "STATUS_CONSULTA_CHEQUE=@STATUSCONSULTACHEQUE, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE AND " & vbCrLf & _
                    "COD_LOJA=@CODLOJA "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function DetalheProdutoUpdate() As String
        Try
            Return "UPDATE  TB_PRODUTO_DETALHE SET " & vbCrLf & _
                    "DSC_DETALHE=@DSCDETALHE, " & vbCrLf & _
                    "STATUS_DETALHE=@STATUSDETALHE, " & vbCrLf & _
                    "DSC_OBS1=@DSCOBS1, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_DETALHE=@CODDETALHE "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function EnderecoProdutoUpdate() As String
        Try
            Return "UPDATE TB_ENDERECO_PRODUTO SET " & vbCrLf & _
                    "DSC_ENDERECO_PRODUTO = @DSCENDERECOPRODUTO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_ENDERECO_PRODUTO = @CODENDERECOPRODUTO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function GavetasUpdate() As String
        Try
            Return "UPDATE TB_GAVETAS SET " & vbCrLf & _
                   "DSC_GAVETAS=@DSCGAVETAS," & vbCrLf & _
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                   "WHERE " & vbCrLf & _
                   "COD_GAVETAS=@CODGAVETAS "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' DSC_TEF and DSC_DESCRICAO are separate columns bound from separate placeholders, and both
    ''' are always written.
    ''' </summary>
    Public Shared Function GerenciadorTEFUpdate() As String
        Try
            Return "UPDATE TB_TEF SET " & vbCrLf & _
                    "DSC_TEF=@DSCTEF, " & vbCrLf & _
                    "STATUS_TEF=@STATUSTEF, " & vbCrLf & _
                    "DSC_DESCRICAO=@DSCDESCRICAO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_TEF=@CODTEF AND " & vbCrLf & _
                    "COD_LOJA=@CODLOJA"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function GrupoClienteUpdate() As String
        Try
            Return "UPDATE TB_GRUPO SET " & vbCrLf & _
                    "DSC_GRUPO = @DSCGRUPO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_GRUPO = @CODGRUPO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function GrupoComissaoUpdate() As String
        Try
            Return "UPDATE TB_GRUPO_COMISSAO SET " & vbCrLf & _
                    "DSC_GRUPO_COMISSAO = @DSCGRUPOCOMISSAO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_GRUPO_COMISSAO = @CODGRUPOCOMISSAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Changes only the TB_GRUPO_PRODUTO description. Rows in TB_ACOMP_PRODUTO and TB_APRESENTACAO
    ''' that refer to the group through COD_GRUPO_PRODUTO are not modified.
    ''' </summary>
    Public Shared Function GrupoProdutoUpdate() As String
        Try
            Return "UPDATE TB_GRUPO_PRODUTO SET " & vbCrLf & _
                    "DSC_GRUPO_PRODUTO = @DSCGRUPOPRODUTO, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#Region "ICMS"
    Public Shared Function ICMSEntradaSaidaUpdate() As String
        Try
            Return "UPDATE TB_INTER_ESTADUAL SET " & vbCrLf & _
                    "DSC_INTER_ESTADUAL = @DSCINTERESTADUAL, " & vbCrLf & _
                    "PER_ALIQUOTA = @PERALIQUOTA, " & vbCrLf & _
                    "FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_INTER_ESTADUAL = @CODINTERESTADUAL AND " & vbCrLf & _
                    "IDE_INTER_ESTADUAL = @IDEINTERESTADUAL AND " & vbCrLf & _
                    "COD_LOJA = @CODLOJA "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Writes DSC_COMPLEMENTO and DSC_AUXILIAR along with the description, matching the column
    ''' layout of BalancaUpdate, so all three placeholders must be bound.
    ''' </summary>
    Public Shared Function ImpressorasChequeUpdate() As String
        Try
            Return "UPDATE TB_IMPRESSORAS_CHEQUE SET " & vbCrLf & _
                    "DSC_IMPRESSORAS_CHEQUE = @DSCIMPRESSORASCHEQUE, " & vbCrLf & _
                    "DSC_COMPLEMENTO = @DSCCOMPLEMENTO, " & vbCrLf & _
                    "DSC_AUXILIAR = @DSCAUXILIAR, " & vbCrLf & _
                    "DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf & _
                    "WHERE " & vbCrLf & _
                    "COD_IMPRESSORAS_CHEQUE = @CODIMPRESSORASCHEQUE AND " & vbCrLf & _
                    "COD_LOJA = @CODLOJA "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' WHERE follows GETDATE() on the same line after a space, and the resulting text is equivalent
    ''' to the other updates. The row is matched by printer code and store.
    ''' </summary>
    Public Shared Function ImpressorasFiscalUpdate() As String
        Try
            Return "UPDATE TB_IMPRESSORAS_FISCAL SET " & vbCrLf & _
                "DSC_IMPRESSORAS_FISCAL = @DSCIMPRESSORASFISCAL, " & vbCrLf & _
                 "DSC_COMPLEMENTO = @DSCCOMPLEMENTO, " & vbCrLf & _
                    "DSC_AUXILIAR = @DSCAUXILIAR, " & vbCrLf & _
                   "DTA_ULT_ALTERACAO=GETDATE() WHERE " & vbCrLf & _
                   "COD_IMPRESSORAS_FISCAL=@CODIMPRESSORASFISCAL AND " & vbCrLf & _
                   "COD_LOJA=@CODLOJA"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' PER_DESCONTO is written exactly as bound. If it is bound as null, SelectLinha still reads it
    ''' back as 0 through ISNULL.
    ''' </summary>
    Public Shared Function LinhaProdutoUpdate() As String
        Try
            Return "UPDATE TB_LINHA_PRODUTO SET " & vbCrLf & _
                     "DSC_LINHA_PRODUTO = @DSCLINHAPRODUTO, " & vbCrLf & _
                   "FLAG_DESCONTO = @FLAGDESCONTO, " & vbCrLf & _
                   "PER_DESCONTO = @PERDESCONTO, " & vbCrLf & _
                  "DTA_ULT_ALTERACAO=GETDATE() WHERE " & vbCrLf & _
                    "COD_LINHA_PRODUTO=@CODLINHAPRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' QTD_MILHAGEM_PREMIO is overwritten with the bound value, not added to, so the caller must
    ''' pass the final quantity.
    ''' </summary>
    Public Shared Function MilhagemPremiosUpdate() As String
        Try
            Return "UPDATE TB_MILHAGEM_PREMIO SET " & vbCrLf & _
                "DSC_MILHAGEM_PREMIO = @DSCMILHAGEMPREMIO, " & vbCrLf & _
                "QTD_MILHAGEM_PREMIO = @QTDMILHAGEMPREMIO, " & vbCrLf & _
                "DTA_ULT_ALTERACAO=GETDATE() WHERE " & vbCrLf & _
                "COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' After this runs, MotivoEstorno returns the new description together with a DTA_ULT_ALTERACAO
    ''' set by the database server's clock.
    ''' </summary>
    Public Shared Function MotivoEstornoUpdate() As String
        Try
            Return "UPDATE TB_MOTIVO_ESTORNO SET " & vbCrLf & _
                " DSC_MOTIVO_ESTORNO = @DSCMOTIVOESTORNO, " & vbCrLf & _
           " DTA_ULT_ALTERACAO=GETDATE()  WHERE " & vbCrLf & _
            " COD_MOTIVO_ESTORNO=@CODMOTIVOESTORNO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
