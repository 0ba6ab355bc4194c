' Builds the SQL text for UPDATE statements, plus one SELECT, against the database tables, each
' returned as a string for the caller to run. Most methods take no arguments and return a fixed
' statement with named @ parameters, which the caller must bind before running it. Every UPDATE
' except TituloFinancairoUpdate also sets DTA_ULT_ALTERACAO with the server's GETDATE(), so no
' timestamp parameter is needed. Each method wraps its body in Try/Catch and returns String.Empty
' if an exception is raised, so callers should check for an empty result before running it.
' ProdutoFiscal is the only builder that puts caller values into the SQL text instead of leaving
' parameters.
Partial Public Class StringConexao

    ''' <summary>
    ''' Matches on both COD_OCORRENCIA_ESTOQUE and TIP_OCORRENCIA_ESTOQUE, so the caller must bind
    ''' both key parameters alongside the three SET parameters.
    ''' </summary>
    Public Shared Function OcorrenciaEstoqueUpdate() As String
        Try
            Return "UPDATE TB_OCORRENCIA_ESTOQUE SET " & vbNewLine &
                   "DSC_OCORRENCIA_ESTOQUE = @DSCOCORRENCIAESTOQUE, " & vbNewLine &
                   "FLAG_OPERACAO = @FLAGOPERACAO, " & vbNewLine &
                   "FLAG_PSICO = @FLAGPSICO, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() WHERE " & vbNewLine &
                   "COD_OCORRENCIA_ESTOQUE = @CODOCORRENCIAESTOQUE AND " & vbNewLine &
                   "TIP_OCORRENCIA_ESTOQUE = @TIPOCORRENCIAESTOQUE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function PBMUpdate1() As String
        Try
            Return "UPDATE TB_PBM SET " & vbNewLine &
                   "DSC_PBM = @DSCPBM, " & vbNewLine &
                   "STATUS_PBM = @STATUSPBM, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() WHERE " & vbNewLine &
                   "COD_PBM = @CODPBM " & vbNewLine
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Every field is a String, so dates, quantities and flags are held as text, and any conversion
    ''' happens wherever the values are read. In a new instance all fields are Nothing. Because this
    ''' is a Structure, assigning it to another variable copies every field, and the copies change
    ''' independently.
    ''' </summary>
    Public Structure Dados_Alterado
        Public sDTA_VALIDADE As String
        Public sFLAG_MAXIMO As String
        Public sPORCENTO_DESCONTO As String
        Public sDESCONTO_MAXIMO As String
        Public sVALOR_PRECO_ANTERIOR As String
        Public sVALOR_VENDA As String
        Public sVALOR_DESCONTO_1 As String
        Public sVALOR_COMPRA As String
        Public sCOD_ENDERECO_PRODUTO As String
        Public sDTA_ESTOQUE_ZERADO As String
        Public sFLAG_ENDERECO As String
        Public sQTA_DEMANDA_INFORMADA As String
        Public sQTA_ESTOQUE As String
        Public sQTA_ESTOQUE_MINIMO As String
        Public sCOD_LOTE As String
        Public sFLAG_ETIQUETA As String
        Public sFLAG_CONTROLE As String
        Public sFLG_MARGEM As String
        Public sDTA_ALTERACAO_VALOR As String
        Public sQTA_EMBALAGEM As String
        Public sPER_CONVERSOR As String
        Public sPER_MARGEM As String
        Public sFLAG_KIT As String
        Public sDTA_ALTERACAO_VENDA As String

    End Structure

    Public Shared Function PlanoContasUpdate() As String
        Try
            Return "UPDATE TB_PLANO_CONTAS SET " & vbNewLine &
                   "DSC_PLANO_CONTAS = @DSCPLANOCONTAS, " & vbNewLine &
                   "DSC_COMPLEMENTO = @DSCCOMPLEMENTO, " & vbNewLine &
                   "DSC_AUXILIAR= @DSCAUXILIAR, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() WHERE " & vbNewLine &
                   "COD_PLANO_CONTAS = @CODPLANOCONTAS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other builders, this puts both arguments directly into the SQL text. Replace
    ''' doubles each single quote so the value stays inside its quoted literal; for example, a code
    ''' O'X becomes 'O''X'. Only DTA_ULT_ALTERACAO changes, for every stock row of the given store
    ''' whose product has the given classification in TB_PRODUTO_BASICO.
    ''' </summary>
    Public Shared Function ProdutoFiscal(sCodLoja As String, sCodClasfis As String) As String
        Try
            Return " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbNewLine &
                   " COD_PRODUTO IN (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_CLASSIFICACAO ='" & Replace(sCodClasfis, "'", "''") & "')" & vbNewLine
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function SetorClientesUpdate() As String
        Try
            Return "UPDATE TB_SETOR SET " & vbNewLine &
                   "DSC_SETOR = @DSCSETOR, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_SETOR = @CODSETOR"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function SituacaoTribUpdate() As String
        Try
            Return "UPDATE TB_SITUACAO SET " & vbNewLine &
                   "DSC_SITUACAO  = @DSCSITUACAO, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_SITUACAO = @CODSITUACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoDocumentoUpdate() As String
        Try
            Return "UPDATE TB_TIPO_DOCUMENTO SET " & vbNewLine &
                   "DSC_TIPO_DOCUMENTO = @DSCTIPODOCUMENTO, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_DOCUMENTO = @CODTIPODOCUMENTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoLivroUpdate() As String
        Try
            Return "UPDATE TB_TIPO_LIVRO SET " & vbNewLine &
                   "DSC_TIPO_LIVRO = @DSCTIPOLIVRO, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_LIVRO = @CODTIPOLIVRO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Besides the description, this also rewrites COD_LOJA and COD_USUARIO_SISTEMA, so the caller
    ''' must bind those two parameters as well.
    ''' </summary>
    Public Shared Function TipoReceituarioUpdate() As String
        Try
            Return "UPDATE TB_RECEITUARIO SET " & vbNewLine &
                   "DSC_RECEITUARIO = @DSCRECEITUARIO, " & vbNewLine &
                   "COD_LOJA = @CODLOJA, " & vbNewLine &
                   "COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_RECEITUARIO = @CODRECEITUARIO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoProdutoUpdate() As String
        Try
            Return "UPDATE TB_TIPO_PRODUTO SET " & vbNewLine &
                   "DSC_TIPO_PRODUTO = @DSCTIPOPRODUTO, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_PRODUTO = @CODTIPOPRODUTO "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoClienteUpdate() As String
        Try
            Return "UPDATE TB_TIPO_CLIENTE SET " & vbNewLine &
                   "DSC_TIPO_CLIENTE = @DSCTIPOCLIENTE, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_CLIENTE = @CODTIPOCLIENTE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TipoFabricanteUpdate() As String
        Try
            Return "UPDATE TB_TIPO_FABRICANTE SET " & vbNewLine &
                   "DSC_TIPO_FABRICANTE = @DSCTIPOFABRICANTE, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TributosUpdate() As String
        Try
            Return "UPDATE TB_TRIBUTACAO SET " & vbNewLine &
                   "DSC_TRIBUTACAO = @DSCTRIBUTACAO, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TRIBUTACAO = @CODTRIBUTACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function UnidadeProdutoUpdate() As String
        Try
            Return "UPDATE TB_UNIDADE SET " & vbNewLine &
                   "DSC_UNIDADE = @DSCUNIDADE, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_UNIDADE = @CODUNIDADE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function UFUpdate() As String
        Try
            Return "UPDATE TB_UF SET " & vbNewLine &
                   "DSC_UF = @DSCUF, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "UF = @UF"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function ViaAplicacaoUpdate() As String
        Try
            Return "UPDATE TB_VIA_APLICACAO SET " & vbNewLine &
                   "DSC_TB_VIA_APLICACAO = @DSCVIAAPLICACAO, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_TB_VIA_APLICACAO = @CODVIAAPLICACAO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function UpdateDetalheProdutoSts() As String
        Try
            Return "UPDATE  TB_PRODUTO_DETALHE SET " & vbNewLine &
                   "STATUS_DETALHE=@STATUSDETALHE, " & vbNewLine &
                   "DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_DETALHE=@CODDETALHE "

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    Public Shared Function TituloFinancairoUpdate() As String
        Try
            Return "UPDATE TB_TITULO_FINANCEIRO SET " & vbNewLine &
                   "COD_PLANO_CONTAS = NULL " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_PLANO_CONTAS = @CODPLANOCONTAS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function TituloFinancairoSelect() As String
        Try
            Return "SELECT COD_PLANO_CONTAS " & vbNewLine &
                   "FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                   "WHERE " & vbNewLine &
                   "COD_PLANO_CONTAS = @CODPLANOCONTAS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
