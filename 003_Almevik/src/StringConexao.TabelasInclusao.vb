' Supplies fixed T-SQL command texts for an ADO.NET-style caller: parameterized INSERTs that add
' rows to lookup tables, and SELECTs that list or look up rows in those tables. Each shared
' function only builds and returns a string and touches no database or shared state, so the
' functions can be called in any order. The caller must bind every @-named parameter that appears
' in the text, with exactly that spelling, before running the command. Every INSERT stamps
' DTA_ULT_ALTERACAO with the server's GETDATE(), so that column never takes a parameter. Most
' builders return String.Empty from their Catch block, which a caller can test for.
Partial Public Class StringConexao

    Public Shared Function OcorrenciaEstoqueInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_OCORRENCIA_ESTOQUE
(COD_OCORRENCIA_ESTOQUE,
 DSC_OCORRENCIA_ESTOQUE,
 TIP_OCORRENCIA_ESTOQUE, 
 FLAG_OPERACAO, 
 FLAG_PSICO, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODOCORRENCIAESTOQUE, 
 @DSCOCORRENCIAESTOQUE, 
 @TIPOCORRENCIAESTOQUE, 
 @FLAGOPERACAO, 
 @FLAGPSICO, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            ' Reached only if building the text throws; the empty result lets a caller notice that
            ' no command was produced.
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Writes only the code, description and status of a TB_PBM row. The COD_LOJA column, which
    ''' PBMLoja filters on, is not part of this insert.
    ''' </summary>
    Public Shared Function PBMInsert1() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_PBM
(COD_PBM,
 DSC_PBM,
 STATUS_PBM, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODPBM, 
 @DSCPBM, 
 @STATUSPBM, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Needs four bound values: code, description, complement and auxiliary text for
    ''' TB_PLANO_CONTAS.
    ''' </summary>
    Public Shared Function PlanoContasInsert() As String

        Dim sSQL As String


        Try

            sSQL = " INSERT INTO TB_PLANO_CONTAS
(COD_PLANO_CONTAS,
 DSC_PLANO_CONTAS,
 DSC_COMPLEMENTO, 
 DSC_AUXILIAR, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODPLANOCONTAS, 
 @DSCPLANOCONTAS, 
 @DSCCOMPLEMENTO, 
 @DSCAUXILIAR, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL


    End Function

    Public Shared Function SetorClientesInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_SETOR 
(COD_SETOR, 
 DSC_SETOR, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODSETOR, 
 @DSCSETOR, 
 GETDATE()) "


            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL


    End Function

    Public Shared Function SituacaoTributariaInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_SITUACAO 
(COD_SITUACAO, 
 DSC_SITUACAO, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODSITUACAO, 
 @DSCSITUACAO, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function TributosInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_TRIBUTACAO 
(COD_TRIBUTACAO, 
 DSC_TRIBUTACAO,
 DTA_ULT_ALTERACAO) 
 VALUES 
 (@CODTRIBUTACAO, 
 @DSCTRIBUTACAO, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Two bound values for TB_TIPO_CLIENTE. This literal has no leading space, which does not
    ''' matter because the text is used on its own.
    ''' </summary>
    Public Shared Function TipoClienteInsert() As String

        Dim sSQL As String

        Try

            sSQL = "INSERT INTO TB_TIPO_CLIENTE 
(COD_TIPO_CLIENTE,
 DSC_TIPO_CLIENTE, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODTIPOCLIENTE,
 @DSCTIPOCLIENTE, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function TipoDocumentoInsert() As String

        Dim sSQL As String

        Try

            sSQL = "INSERT INTO TB_TIPO_DOCUMENTO 
(COD_TIPO_DOCUMENTO,
 DSC_TIPO_DOCUMENTO, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODTIPODOCUMENTO,
 @DSCTIPODOCUMENTO, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function TipoFornecedorInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_TIPO_FABRICANTE 
(COD_TIPO_FABRICANTE,
 DSC_TIPO_FABRICANTE, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODTIPOFABRICANTE,
 @DSCTIPOFABRICANTE,
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function TipoLivroInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_TIPO_LIVRO 
(COD_TIPO_LIVRO,
 DSC_TIPO_LIVRO, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODTIPOLIVRO,
 @DSCTIPOLIVRO,
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function TipoReceituarioInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_RECEITUARIO 
(COD_RECEITUARIO,
 DSC_RECEITUARIO, 
 COD_LOJA, 
 COD_USUARIO_SISTEMA, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODRECEITUARIO,
 @DSCRECEITUARIO,
 @CODLOJA,
 @CODUSUARIOSISTEMA,
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function TipoProdutoInsert() As String

        Dim sSQL As String

        Try

            ' @CODTIPOPRODUTO fills COD_TIPO_PRODUTO and @DSCTIPOPRODUTO fills
            ' DSC_TIPO_PRODUTO.
            sSQL = " INSERT INTO TB_TIPO_PRODUTO 
(COD_TIPO_PRODUTO,
 DSC_TIPO_PRODUTO, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODTIPOPRODUTO,
 @DSCTIPOPRODUTO,
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function UnidadeProdutoInsert() As String

        Dim sSQL As String

        Try

            sSQL = " INSERT INTO TB_UNIDADE 
(COD_UNIDADE, 
 DSC_UNIDADE, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODUNIDADE, 
 @DSCUNIDADE, 
 GETDATE()) "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function UFInsert() As String

        Dim sSQL As String

        Try

            sSQL = "INSERT INTO TB_UF 
(UF, 
 DSC_UF, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@UF,
 @DSCUF,
 GETDATE())"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function ViaAplicacaoInsert() As String

        Dim sSQL As String

        Try

            sSQL = "INSERT INTO TB_VIA_APLICACAO 
(COD_TB_VIA_APLICACAO, 
 DSC_TB_VIA_APLICACAO, 
 DTA_ULT_ALTERACAO) 
 VALUES 
(@CODVIAAPLICACAO,
 @DSCVIAAPLICACAO,
 GETDATE())"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Takes no parameters and lists every TB_ACOMP_PRODUTO row alphabetically by description. Each
    ''' row includes its COD_GRUPO_PRODUTO, so the caller can group rows by product group.
    ''' </summary>
    Public Shared Function AcompProduto() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_ACOMP_PRODUTO, 
 DSC_ACOMP_PRODUTO, 
 FLAG_ACOMP, 
 COD_GRUPO_PRODUTO 
 FROM TB_ACOMP_PRODUTO 
 ORDER BY DSC_ACOMP_PRODUTO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists all presentations with their product group, ordered by description.
    ''' </summary>
    Public Shared Function ApresentacaoProduto() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_APRESENTACAO, 
 DSC_APRESENTACAO, 
 COD_GRUPO_PRODUTO, 
 DTA_ULT_ALTERACAO 
 FROM TB_APRESENTACAO 
 ORDER BY DSC_APRESENTACAO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Unfiltered list across all stores. ArquivoMagneticoLoja returns the same columns for one
    ''' store only.
    ''' </summary>
    Public Shared Function ArquivoMagnetico() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_ARQUIVO_MAGNETICO, 
 DSC_ARQUIVO_MAGNETICO, 
 STATUS_ARQUIVO_MAGNETICO, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO 
 FROM TB_ARQUIVO_MAGNETICO 
 ORDER BY DSC_ARQUIVO_MAGNETICO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function ArquivoMagneticoLoja() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_ARQUIVO_MAGNETICO, 
 DSC_ARQUIVO_MAGNETICO, 
 STATUS_ARQUIVO_MAGNETICO, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO 
 FROM TB_ARQUIVO_MAGNETICO 
 WHERE 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_ARQUIVO_MAGNETICO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists code and description pairs of TB_ATRIBUTO_1 by description. Atributo2 does the same
    ''' for TB_ATRIBUTO_2.
    ''' </summary>
    Public Shared Function Atributo1() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_ATRIBUTO_1, 
 DSC_ATRIBUTO_1 
 FROM TB_ATRIBUTO_1 
 ORDER BY DSC_ATRIBUTO_1"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function Atributo2() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_ATRIBUTO_2, 
 DSC_ATRIBUTO_2 
 FROM TB_ATRIBUTO_2 
 ORDER BY DSC_ATRIBUTO_2"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function Balanca() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_BALANCA, 
 DSC_BALANCA, 
 DSC_COMPLEMENTO, 
 DSC_AUXILIAR, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO 
 FROM TB_BALANCA 
 WHERE 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_BALANCA"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Unlike most lists here, rows are ordered by COD_CFOP rather than by description.
    ''' </summary>
    Public Shared Function CFOP() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_CFOP, 
 DSC_CFOP, 
 TIP_CFOP, 
 FLAG_CFOP, 
 IDE_CFOP 
 FROM TB_CFOP 
 ORDER BY COD_CFOP"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Exact equality on the description, not a prefix match, so it returns zero rows when no
    ''' classification has that text. It can serve as an existence check before an insert.
    ''' </summary>
    Public Shared Function SelectClassificacaoFiscal() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_CLASSIFICACAO, 
 DSC_CLASSIFICACAO, 
 DTA_ULT_ALTERACAO 
 FROM TB_CLASSIFICACAO 
 WHERE DSC_CLASSIFICACAO=@DSCCLASSIFICACAO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Full, unfiltered list of classifications, ordered by description.
    ''' </summary>
    Public Shared Function ClassificacaoFiscal() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_CLASSIFICACAO, 
 DSC_CLASSIFICACAO, 
 DTA_ULT_ALTERACAO 
 FROM TB_CLASSIFICACAO 
 ORDER BY DSC_CLASSIFICACAO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function ConsultaChequeLoja() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_CONSULTA_CHEQUE, 
 DSC_CONSULTA_CHEQUE, 
 STATUS_CONSULTA_CHEQUE, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO 
 FROM TB_CONSULTA_CHEQUE 
 WHERE 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_CONSULTA_CHEQUE"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Builds the text in pieces, so the row limit can be added only when requested.
    ''' </summary>
    Public Shared Function DetalheProduto(bPrimeiro As Boolean) As String

        Dim sSQL As String

        Try

            sSQL = " SELECT "

            ' With bPrimeiro True the text becomes " SELECT  TOP 1  COD_DETALHE, ..." and only one
            ' row comes back. With False, every row is returned. The doubled spaces are harmless
            ' to SQL Server.
            If bPrimeiro = True Then
                sSQL = sSQL + " TOP 1 "
            End If

            ' Sorting by STATUS_DETALHE first means that, under TOP 1, the row returned is the
            ' lowest status value, with ties broken by description.
            sSQL = sSQL + " COD_DETALHE, 
 DSC_DETALHE, 
 STATUS_DETALHE, 
 DSC_OBS1, 
 DTA_ULT_ALTERACAO 
 FROM TB_PRODUTO_DETALHE 
 ORDER BY STATUS_DETALHE, DSC_DETALHE"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function DetalheProdutoSts() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_DETALHE, 
 DSC_DETALHE, 
 STATUS_DETALHE, 
 DSC_OBS1, 
 DTA_ULT_ALTERACAO 
 FROM TB_PRODUTO_DETALHE 
 WHERE STATUS_DETALHE=@STATUSDETALHE 
 ORDER BY DSC_DETALHE"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function EnderecoProduto() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_ENDERECO_PRODUTO, 
 DSC_ENDERECO_PRODUTO 
 FROM TB_ENDERECO_PRODUTO 
 ORDER BY DSC_ENDERECO_PRODUTO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists all drawer records, ordered by description.
    ''' </summary>
    Public Shared Function Gavetas() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_GAVETAS, 
 DSC_GAVETAS, 
 DTA_ULT_ALTERACAO 
 FROM TB_GAVETAS 
 ORDER BY DSC_GAVETAS"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Store-specific list of TB_TEF rows, which includes both DSC_TEF and a separate DSC_DESCRICAO
    ''' column.
    ''' </summary>
    Public Shared Function GerenciadorTEFLoja() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_TEF, 
 DSC_TEF, 
 STATUS_TEF, 
 DSC_DESCRICAO,  
 COD_LOJA,  
 DTA_ULT_ALTERACAO  
 FROM TB_TEF 
 WHERE 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_TEF"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function GrupoComissao() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_GRUPO_COMISSAO, 
 DSC_GRUPO_COMISSAO, 
 DTA_ULT_ALTERACAO  
 FROM TB_GRUPO_COMISSAO 
 ORDER BY DSC_GRUPO_COMISSAO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Reads TB_GRUPO, the generic group table, returning only code and description.
    ''' </summary>
    Public Shared Function GrupoCliente() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_GRUPO, 
 DSC_GRUPO 
 FROM TB_GRUPO 
 ORDER BY DSC_GRUPO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function GrupoProduto() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_GRUPO_PRODUTO, 
 DSC_GRUPO_PRODUTO 
 FROM TB_GRUPO_PRODUTO 
 ORDER BY DSC_GRUPO_PRODUTO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function ICMSEntradaSaida() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_INTER_ESTADUAL, 
 DSC_INTER_ESTADUAL, 
 PER_ALIQUOTA, 
 FLAG_INTER_ESTADUAL, 
 IDE_INTER_ESTADUAL 
 FROM TB_INTER_ESTADUAL 
 WHERE 
 FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL And 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_INTER_ESTADUAL"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Looks up by three keys at once and has no ORDER BY, so if several rows match, SQL Server
    ''' does not guarantee their order.
    ''' </summary>
    Public Shared Function IcmsSelect() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_INTER_ESTADUAL, 
 DSC_INTER_ESTADUAL, 
 PER_ALIQUOTA, 
 FLAG_INTER_ESTADUAL, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO, 
 IDE_INTER_ESTADUAL 
 FROM TB_INTER_ESTADUAL 
 WHERE 
 IDE_INTER_ESTADUAL = @IDEINTERESTADUAL And 
 FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL And 
 COD_LOJA = @CODLOJA "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    Public Shared Function ImpressorasChequeLoja() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_IMPRESSORAS_CHEQUE, 
 DSC_IMPRESSORAS_CHEQUE, 
 DSC_COMPLEMENTO, 
 DSC_AUXILIAR, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO  
 FROM TB_IMPRESSORAS_CHEQUE 
 WHERE 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_IMPRESSORAS_CHEQUE"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Same shape as ImpressorasChequeLoja, but against TB_IMPRESSORAS_FISCAL.
    ''' </summary>
    Public Shared Function ImpressorasFiscalLoja() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_IMPRESSORAS_FISCAL, 
 DSC_IMPRESSORAS_FISCAL, 
 DSC_COMPLEMENTO, 
 DSC_AUXILIAR, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO  
 FROM TB_IMPRESSORAS_FISCAL 
 WHERE 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_IMPRESSORAS_FISCAL"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Besides code and description, each line carries its discount flag and discount percentage.
    ''' </summary>
    Public Shared Function LinhaProduto() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_LINHA_PRODUTO, 
 DSC_LINHA_PRODUTO, 
 FLAG_DESCONTO, 
 PER_DESCONTO 
 FROM TB_LINHA_PRODUTO 
 ORDER BY DSC_LINHA_PRODUTO "

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Returns one batch of seven SELECT statements instead of a single query. The batch is used to
    ''' see where a product line is referenced.
    ''' </summary>
    Public Shared Function LinhaProdutoUti() As String

        Dim sSQL As String

        Try

            ' The one @CODLINHAPRODUTO value is reused by all seven statements, and the batch
            ' yields seven result sets in this order. A reader that consumes them by position
            ' (NextResult, or Tables(0) to Tables(6) after a DataSet fill) must match it, so
            ' adding or reordering statements shifts every later index. The first four use TOP 1
            ' because only existence matters: an empty set means that table has no reference to
            ' the line. The sixth statement's LEFT OUTER JOIN keeps TB_LINHA_PADRAO rows that have
            ' no TB_PADRAO_SELECAO match, returning them with a null FLAG_STATUS.
            sSQL = " SELECT TOP 1 COD_LINHA_PRODUTO FROM TB_FORNECEDOR_DESCONTO WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO
  SELECT TOP 1 COD_LINHA_PRODUTO  FROM TB_PRODUTO_BASICO WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO
  SELECT TOP 1 COD_LINHA_PRODUTO  FROM TB_GRUPO_COMISSAO_LINHA WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO
  SELECT TOP 1 COD_LINHA_PRODUTO  FROM TB_PROMO_LINHA WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO
  SELECT STS_LINHA_BLOQUEADA FROM TB_LINHA_BLOQUEADA WHERE COD_LINHA_PRODUTO =  @CODLINHAPRODUTO ORDER BY STS_LINHA_BLOQUEADA 
  SELECT PS.FLAG_STATUS, LP.COD_SELECAO FROM TB_LINHA_PADRAO LP LEFT OUTER JOIN TB_PADRAO_SELECAO PS ON PS.COD_SELECAO = LP.COD_SELECAO WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO ORDER BY FLAG_STATUS
  SELECT COD_LINHA_PRODUTO FROM TB_LINHA_PROD_BLOQ WHERE COD_LINHA_PRODUTO = @CODLINHAPRODUTO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists reward records with their mileage quantity, ordered by description.
    ''' </summary>
    Public Shared Function MilhagemPremio() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_MILHAGEM_PREMIO, 
 DSC_MILHAGEM_PREMIO, 
 QTD_MILHAGEM_PREMIO, 
 DTA_ULT_ALTERACAO  
 FROM TB_MILHAGEM_PREMIO 
 ORDER BY DSC_MILHAGEM_PREMIO"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' The only builder here without a Try block, so any exception would reach the caller instead
    ''' of producing String.Empty.
    ''' </summary>
    Public Shared Function Mva() As String

        Dim sSQL As String

        ' ISNULL turns missing percentages into 0, so readers never see nulls in these columns.
        ' PER_INTER_ESTADUAL comes back under the alias PER_ITENS_ESTADUAL, and readers must use
        ' that alias name.
        sSQL = " SELECT 
 COD_MVA, 
 DSC_MVA, 
 ISNULL(PER_ESTADUAL,0) AS PER_ESTADUAL, 
 ISNULL(PER_INTER_ESTADUAL,0) AS PER_ITENS_ESTADUAL 
 FROM TB_MVA 
 ORDER BY DSC_MVA "

        Return sSQL

    End Function

    ''' <summary>
    ''' Store-filtered list of TB_PBM rows, the table that PBMInsert1 writes to.
    ''' </summary>
    Public Shared Function PBMLoja() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_PBM, 
 DSC_PBM, 
 STATUS_PBM, 
 COD_LOJA, 
 DTA_ULT_ALTERACAO  
 FROM TB_PBM 
 WHERE 
 COD_LOJA = @CODLOJA 
 ORDER BY DSC_PBM"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Prefix search: the server appends '%' to the bound value, so "AB" matches every description
    ''' beginning with AB. Any % or _ inside the value still acts as a wildcard. The status filter
    ''' also applies, and there is no ORDER BY.
    ''' </summary>
    Public Shared Function PesqDSCDetalheProd() As String

        Dim sSQL As String

        Try

            sSQL = " SELECT 
 COD_DETALHE, 
 DSC_DETALHE, 
 STATUS_DETALHE, 
 DSC_OBS1, 
 DTA_ULT_ALTERACAO 
 FROM TB_PRODUTO_DETALHE 
 WHERE DSC_DETALHE Like  @DSCDETALHE + '%' 
 AND STATUS_DETALHE=@STATUSDETALHE"

            Return sSQL

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

End Class
