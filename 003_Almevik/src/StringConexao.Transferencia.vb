' Builds SQL Server command text for order lines, store transfers, stock movement items,
' configuration reads, store and MVA lookups and invoice checks, and returns it as a String for
' the caller to run; no method here opens a connection or executes anything. Statements written
' with @names need the caller to bind every named parameter, while others embed caller values as
' quoted literals with each single quote doubled. Most methods wrap the building in Try and return
' String.Empty on an exception, so callers should check for an empty result before running it. The
' methods share no state and can be called in any order.
Imports ProdutosBLL
Imports Auxiliares
Imports AuxiliaresBeta
Imports Auxiliares.Constantes
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports System.Windows.Forms

Partial Public Class StringConexao


    Public Shared Function InsertPedidoProduto() As String
        Try

            ' The EXISTS test uses the same five key conditions as the UPDATE's WHERE below; if
            ' the two lists drifted apart, the branch chosen would no longer match the row that
            ' branch touches.
            InsertPedidoProduto = "IF Not EXISTS (SELECT COD_PRODUTO FROM TB_PEDIDO_PRODUTO " & vbCrLf &
                                  " WHERE " & vbCrLf &
                                  " COD_PRODUTO = @CODPRODUTO And " & vbCrLf &
                                  " IDE_PEDIDO = @IDEPEDIDO And " & vbCrLf &
                                  " NRO_PEDIDO = @NROPEDIDO And " & vbCrLf &
                                  " COD_LOJA = @CODLOJA And " & vbCrLf &
                                  " NRO_CFOP = @NROCFOP) " & vbCrLf &
                                  "BEGIN " & vbCrLf

            ' The END closing the insert branch must come before ELSE so the batch reads IF ...
            ' BEGIN ... END ELSE BEGIN ... END; every piece ends with vbCrLf so keywords from
            ' adjacent pieces never run together.
            InsertPedidoProduto &= " INSERT INTO TB_PEDIDO_PRODUTO (" & vbCrLf &
                                   " COD_PRODUTO, " & vbCrLf &
                                   " DSC_PRODUTO, " & vbCrLf &
                                   " NRO_LINDT, " & vbCrLf &
                                   " IDE_PEDIDO, " & vbCrLf &
                                   " QTA_ATENDIDA, " & vbCrLf &
                                   " QTA_EMBALAGEM, " & vbCrLf &
                                   " QTA_PEDIDA, " & vbCrLf &
                                   " QTA_PENDENTE, " & vbCrLf &
                                   " STATUS_PEDIDO_PRODUTO, " & vbCrLf &
                                   " VLR_DESC1, " & vbCrLf &
                                   " VLR_DESC2, " & vbCrLf &
                                   " VLR_DESC3, " & vbCrLf &
                                   " VLR_VENDA, " & vbCrLf &
                                   " NRO_PEDIDO, " & vbCrLf &
                                   " COD_LOJA, " & vbCrLf &
                                   " NRO_CFOP) " & vbCrLf &
                                   " VALUES ( " & vbCrLf &
                                   " @CODPRODUTO, " & vbCrLf &
                                   " @DSCPRODUTO, " & vbCrLf &
                                   " @NROLINDT, " & vbCrLf &
                                   " @IDEPEDIDO, " & vbCrLf &
                                   " @QTAATENDIDA, " & vbCrLf &
                                   " @QTAEMBALAGEM, " & vbCrLf &
                                   " @QTAPEDIDA, " & vbCrLf &
                                   " @QTAPENDENTE, " & vbCrLf &
                                   " @STATUSPEDIDOPRODUTO, " & vbCrLf &
                                   " @VLRDESC1, " & vbCrLf &
                                   " @VLRDES2, " & vbCrLf &
                                   " @VLRDES3, " & vbCrLf &
                                   " @VLRVENDA, " & vbCrLf &
                                   " @NROPEDIDO, " & vbCrLf &
                                   " @CODLOJA, " & vbCrLf &
                                   " @NROCFOP) " & vbCrLf &
                                   " END " & vbCrLf


            ' The five key columns appear only in the WHERE, never in SET, so an update cannot
            ' move a row to a different key.
            InsertPedidoProduto &= " ELSE" & vbCrLf &
                                   " BEGIN " & vbCrLf &
                                   " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf &
                                   " DSC_PRODUTO = @DSCPRODUTO, " & vbCrLf &
                                   " NRO_LINDT = @NROLINDT, " & vbCrLf &
                                   " QTA_ATENDIDA = @QTAATENDIDA, " & vbCrLf &
                                   " QTA_EMBALAGEM = @QTAEMBALAGEM, " & vbCrLf &
                                   " QTA_PEDIDA = @QTAPEDIDA, " & vbCrLf &
                                   " QTA_PENDENTE = @QTAPENDENTE, " & vbCrLf &
                                   " STATUS_PEDIDO_PRODUTO = @STATUSPEDIDOPRODUTO, " & vbCrLf &
                                   " VLR_DESC1 = @VLRDESC1, " & vbCrLf &
                                   " VLR_DESC2 = @VLRDES2, " & vbCrLf &
                                   " VLR_DESC3 = @VLRDES3, " & vbCrLf &
                                   " VLR_VENDA = @VLRVENDA " & vbCrLf &
                                   " WHERE " & vbCrLf &
                                   " COD_PRODUTO = @CODPRODUTO And " & vbCrLf &
                                   " IDE_PEDIDO = @IDEPEDIDO And " & vbCrLf &
                                   " NRO_PEDIDO = @NROPEDIDO And " & vbCrLf &
                                   " COD_LOJA = @CODLOJA And " & vbCrLf &
                                   " NRO_CFOP = @NROCFOP  " & vbCrLf &
                                   " END " & vbCrLf

        Catch ex As Exception
            ' Any exception while building yields String.Empty rather than partial SQL.
            InsertPedidoProduto = String.Empty
        End Try

    End Function

    Public Shared Function InsertPedidoProduto(ByVal iCount As Int32) As String
        Try

            ' The existence check carries a NOLOCK hint, so it takes no shared locks and can read
            ' rows not yet committed; the one-parameter form above has no such hint.
            InsertPedidoProduto = "IF Not EXISTS (SELECT COD_PRODUTO FROM TB_PEDIDO_PRODUTO (NOLOCK) " & vbCrLf &
                                  " WHERE " & vbCrLf &
                                  " COD_PRODUTO = @CODPRODUTO" & iCount & " And " & vbCrLf &
                                  " IDE_PEDIDO = @IDEPEDIDO" & iCount & " And " & vbCrLf &
                                  " NRO_PEDIDO = @NROPEDIDO" & iCount & " And " & vbCrLf &
                                  " COD_LOJA = @CODLOJA" & iCount & " And " & vbCrLf &
                                  " NRO_CFOP = @NROCFOP" & iCount & ") " & vbCrLf &
                                  "BEGIN " & vbCrLf

            ' On two Strings, += concatenates just like the &= used in the other overload.
            InsertPedidoProduto += " INSERT INTO TB_PEDIDO_PRODUTO (" & vbCrLf &
                                   " COD_PRODUTO, " & vbCrLf &
                                   " DSC_PRODUTO, " & vbCrLf &
                                   " NRO_LINDT, " & vbCrLf &
                                   " IDE_PEDIDO, " & vbCrLf &
                                   " QTA_ATENDIDA, " & vbCrLf &
                                   " QTA_EMBALAGEM, " & vbCrLf &
                                   " QTA_PEDIDA, " & vbCrLf &
                                   " QTA_PENDENTE, " & vbCrLf &
                                   " STATUS_PEDIDO_PRODUTO, " & vbCrLf &
                                   " VLR_DESC1, " & vbCrLf &
                                   " VLR_DESC2, " & vbCrLf &
                                   " VLR_DESC3, " & vbCrLf &
                                   " VLR_VENDA, " & vbCrLf &
                                   " NRO_PEDIDO, " & vbCrLf &
                                   " COD_LOJA, " & vbCrLf &
                                   " NRO_CFOP) " & vbCrLf &
                                   " VALUES ( " & vbCrLf &
                                   " @CODPRODUTO" & iCount & ", " & vbCrLf &
                                   " @DSCPRODUTO" & iCount & ", " & vbCrLf &
                                   " @NROLINDT" & iCount & ", " & vbCrLf &
                                   " @IDEPEDIDO" & iCount & ", " & vbCrLf &
                                   " @QTAATENDIDA" & iCount & ", " & vbCrLf &
                                   " @QTAEMBALAGEM" & iCount & ", " & vbCrLf &
                                   " @QTAPEDIDA" & iCount & ", " & vbCrLf &
                                   " @QTAPENDENTE" & iCount & ", " & vbCrLf &
                                   " @STATUSPEDIDOPRODUTO" & iCount & ", " & vbCrLf &
                                   " @VLRDESC1" & iCount & ", " & vbCrLf &
                                   " @VLRDES2" & iCount & ", " & vbCrLf &
                                   " @VLRDES3" & iCount & ", " & vbCrLf &
                                   " @VLRVENDA" & iCount & ", " & vbCrLf &
                                   " @NROPEDIDO" & iCount & ", " & vbCrLf &
                                   " @CODLOJA" & iCount & ", " & vbCrLf &
                                   " @NROCFOP" & iCount & ") " & vbCrLf &
                                   " END " & vbCrLf


            ' As in the other overload, SET leaves the key columns alone and the WHERE repeats the
            ' EXISTS conditions with the same suffix.
            InsertPedidoProduto += " ELSE" & vbCrLf &
                                   " BEGIN " & vbCrLf &
                                   " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf &
                                   " DSC_PRODUTO = @DSCPRODUTO" & iCount & ", " & vbCrLf &
                                   " NRO_LINDT = @NROLINDT" & iCount & ", " & vbCrLf &
                                   " QTA_ATENDIDA = @QTAATENDIDA" & iCount & ", " & vbCrLf &
                                   " QTA_EMBALAGEM = @QTAEMBALAGEM" & iCount & ", " & vbCrLf &
                                   " QTA_PEDIDA = @QTAPEDIDA" & iCount & ", " & vbCrLf &
                                   " QTA_PENDENTE = @QTAPENDENTE" & iCount & ", " & vbCrLf &
                                   " STATUS_PEDIDO_PRODUTO = @STATUSPEDIDOPRODUTO" & iCount & ", " & vbCrLf &
                                   " VLR_DESC1 = @VLRDESC1" & iCount & ", " & vbCrLf &
                                   " VLR_DESC2 = @VLRDES2" & iCount & ", " & vbCrLf &
                                   " VLR_DESC3 = @VLRDES3" & iCount & ", " & vbCrLf &
                                   " VLR_VENDA = @VLRVENDA" & iCount & " " & vbCrLf &
                                   " WHERE " & vbCrLf &
                                   " COD_PRODUTO = @CODPRODUTO" & iCount & " And " & vbCrLf &
                                   " IDE_PEDIDO = @IDEPEDIDO" & iCount & " And " & vbCrLf &
                                   " NRO_PEDIDO = @NROPEDIDO" & iCount & " And " & vbCrLf &
                                   " COD_LOJA = @CODLOJA" & iCount & " And " & vbCrLf &
                                   " NRO_CFOP = @NROCFOP" & iCount & " " & " " & vbCrLf &
                                   " END " & vbCrLf

        Catch ex As Exception
            InsertPedidoProduto = String.Empty
        End Try

    End Function

    Public Shared Function InsertTrans() As String
        Try

         InsertTrans = " INSERT INTO TB_TRANSLOJA ( " & vbCrLf & _
                                      " COD_LOJA_ORIGEM, " & vbCrLf & _
                                      " COD_LOJA_DESTINO, " & vbCrLf & _
                                      " COD_ENTREGADO, " & vbCrLf & _
                                      " DSC_OBSERVACAO, " & vbCrLf & _
                                      " FLAG_TRANSLOJA, " & vbCrLf & _
                                      " DTA_PEDIDO, " & vbCrLf & _
                                      " DTA_ATENDIDO, " & vbCrLf & _
                                      " DTA_RECEBIDO, " & vbCrLf & _
                                      " COD_USUARIO_PEDIDO, " & vbCrLf & _
                                      " COD_USUARIO_ATENDIDO, " & vbCrLf & _
                                      " COD_USUARIO_RECEBIDO) " & vbCrLf & _
                                      " VALUES ( " & vbCrLf & _
                                      " @CODLOJAORIGEM, " & vbCrLf & _
                                      " @CODLOJADESTINO, " & vbCrLf & _
                                      " @CODENTREGADO, " & vbCrLf & _
                                      " @DSCOBSERVACAO, " & vbCrLf & _
                                      " @FLAGTRANSLOJA, " & vbCrLf & _
                                      " @DTAPEDIDO, " & vbCrLf & _
                                      " @DTAATENDIDO, " & vbCrLf & _
                                      " @DTARECEBIDO, " & vbCrLf & _
                                      " @CODUSUARIOPEDIDO, " & vbCrLf & _
                                      " @CODUSUARIOATENDIDO, " & vbCrLf & _
                                      " @CODUSUARIORECEBIDO) "
        Catch ex As Exception
            InsertTrans = String.Empty
        End Try

    End Function

    Public shared function InserirTransLojaProd() As String
        
     Try

            ' Columns and values pair up by position only, so inserting or removing an entry in
            ' one list without the other shifts every later value into the wrong column.
            InserirTransLojaProd = " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf &
                                   " NRO_MOVIMENTACAO, " & vbCrLf &
                                   " QTD_PEDIDO, " & vbCrLf &
                                   " QTD_ATENDIDO, " & vbCrLf &
                                   " QTD_RECEBIDO, " & vbCrLf &
                                   " VLR_ITEM, " & vbCrLf &
                                   " VLR_COMPRA, " & vbCrLf &
                                   " VLR_PMU, " & vbCrLf &
                                   " COD_PRODUTO, " & vbCrLf &
                                   " FLG_MOVIMENTACAO, " & vbCrLf &
                                   " COD_LOJA, " & vbCrLf &
                                   " DTA_MOVIMENTACAO, " & vbCrLf &
                                   " IDE_SEQFIS, " & vbCrLf &
                                   " DTA_ULT_ALTERACAO, " & vbCrLf &
                                   " QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                                   " QTD_ESTOQUE, " & vbCrLf &
                                   " QTD_EMBALAGEM, " & vbCrLf &
                                   " FLG_OPERACAO, " & vbCrLf &
                                   " DSC_PRODUTO, " & vbCrLf &
                                   " FLG_PRIMEIRO, " & vbCrLf &
                                   " NRO_LOTE, " & vbCrLf &
                                   " FLG_CONTROLE, " & vbCrLf &
                                   " DTA_FABRICACAO, " & vbCrLf &
                                   " DTA_VENCIMENTO) " & vbCrLf &
                                   " VALUES ( " & vbCrLf &
                                   " @NROTRANSLOJA, " & vbCrLf &
                                   " @QTEPEDIDO, " & vbCrLf &
                                   " @QTEATENDIDO, " & vbCrLf &
                                   " @QTERECEBIDO, " & vbCrLf &
                                   " @VLRVENDA, " & vbCrLf &
                                   " @VLRCOMPRA, " & vbCrLf &
                                   " @VLRPMU, " & vbCrLf &
                                   " @CODPRODUTO, " & vbCrLf &
                                   " @FLGMOVIMENTACAO, " & vbCrLf &
                                   " @CODLOJA, " & vbCrLf &
                                   " @DTAMOVIMENTACAO, " & vbCrLf &
                                   " @IDESEQFIS, " & vbCrLf &
                                   " GETDATE(), " & vbCrLf &
                                   " @QTDESTOQUEANTERIOR, " & vbCrLf &
                                   " @QTDESTOQUE, " & vbCrLf &
                                   " @QTDEMBALAGEM, " & vbCrLf &
                                   " @FLGOPERACAO, " & vbCrLf &
                                   " @DSCPRODUTO, " & vbCrLf &
                                   " @FLGPRIMEIRO, " & vbCrLf &
                                   " @NROLOTE, " & vbCrLf &
                                   " @FLGCONTROLE, " & vbCrLf &
                                   " @DTAFABRICACAO, " & vbCrLf &
                                   " @DTAVENCIMENTO) " & vbCrLf
        Catch ex As Exception
            ' Failure yields String.Empty for the caller to test.
            InserirTransLojaProd = String.Empty
        End Try

    End function

    ''' <summary>
    ''' Builds the same kind of movement item insert but writes the values of strTransProd as
    ''' literals, and it fills only eleven columns: FLG_MOVIMENTACAO is always 'T' and
    ''' DTA_ULT_ALTERACAO comes from GETDATE(), while store, movement date and the other columns set
    ''' by InserirTransLojaProd are not written.
    ''' </summary>
    Public Shared Function InserirTransProd(ByVal strTransProd As ProPublicas.Trans_Prod) As String
        Try

            ' Text fields are quoted with each single quote doubled, so O'X becomes 'O''X'.
            ' Numbers go unquoted through ToString, which follows the current culture, and then
            ' any comma becomes a period: a quantity printed as 12,5 under a comma-decimal culture
            ' is sent as 12.5, which SQL Server reads as a decimal.
            InserirTransProd = " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf & _
                                   " NRO_MOVIMENTACAO, " & vbCrLf & _
                                   " QTD_PEDIDO, " & vbCrLf & _
                                   " QTD_ATENDIDO, " & vbCrLf & _
                                   " QTD_RECEBIDO, " & vbCrLf & _
                                   " VLR_ITEM, " & vbCrLf & _
                                   " VLR_COMPRA, " & vbCrLf & _
                                   " VLR_PMU, " & vbCrLf & _
                                   " COD_PRODUTO, " & vbCrLf & _
                                   " FLG_MOVIMENTACAO, " & vbCrLf & _
                                   " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                   " FLG_PRIMEIRO) " & vbCrLf & _
                                   " VALUES ( " & vbCrLf & _
                                   "'" & Replace(strTransProd.sNroTransLoja, "'", "''") & "', " & vbCrLf & _
                                   "" & strTransProd.dQtePedido.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                   "" & strTransProd.dQteAtendido.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                   "" & strTransProd.dQteRecebido.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                   "" & strTransProd.dVlrVenda.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                   "" & strTransProd.dVlrCompra.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                   "" & strTransProd.dVlrPmu.ToString.Replace(",", ".") & ", " & vbCrLf & _
                                   "'" & Replace(strTransProd.sCodProduto, "'", "''") & "', " & vbCrLf & _
                                   "'T', " & vbCrLf & _
                                   " GETDATE(), " & vbCrLf & _
                                   "'" & Replace(strTransProd.sFlgPrimeiro, "'", "''") & "') "
        Catch ex As Exception
            InserirTransProd = String.Empty
        End Try
    End Function

    Public Shared Function LerSecao(ByVal bTerminal As Boolean) As String
        Try
            LerSecao =  " SELECT " & vbCrLf & _
                        " COD_LOJA, " & vbCrLf & _
                        " DSC_SECAO, " & vbCrLf & _
                        " DSC_CHAVE, " & vbCrLf & _
                        " FLG_TIPO, " & vbCrLf & _
                        " COD_USUARIO_SISTEMA, " & vbCrLf & _
                        " DSC_VALOR, " & vbCrLf & _
                        " COD_TERMINAL, " & vbCrLf & _
                        " DTA_ULT_ALTERACAO" & vbCrLf & _
                        " FROM TB_CONFIGURACAO  " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                        " DSC_SECAO = @DSCSECAO AND " & vbCrLf & _
                        " FLG_TIPO = @FLGTIPO " & vbCrLf
            ' The terminal condition can simply be appended because the base text ends with a
            ' complete condition, ready for another AND.
            If bTerminal Then
                LerSecao &= " AND COD_TERMINAL = @CODTERMINAL "
            End If
        Catch ex As Exception
            LerSecao = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes classification codes that no row in TB_PRODUTO_BASICO, TB_OPERACAO_FISCAL or
    ''' TB_DADOS_OPERACAO refers to. Each correlated TOP 1 subquery returns NULL when no referencing
    ''' row exists, so a code is deleted only when all three are NULL, and a code used by any one
    ''' table stays. There is no Try here.
    ''' </summary>
    Public Shared Function LimpaNcm() As String
        LimpaNcm = " DELETE TB_CLASSIFICACAO" & vbCrLf &
                   " WHERE" & vbCrLf &
                    " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_PRODUTO_BASICO WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO) IS NULL AND" & vbCrLf &
                    " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO) IS NULL AND" & vbCrLf &
                    " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_DADOS_OPERACAO WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO) IS NULL" & vbCrLf
    End Function
    ''' <summary>
    ''' Lists stores from TB_EMPRESAS ordered by name, with the regime description joined from
    ''' TB_REGIME; the LEFT OUTER JOIN keeps a store whose COD_REGIME has no match, giving NULL in
    ''' DSC_REGIME. PWD_EMAIL is converted to VARCHAR and a NULL NRO_PORTA is reported as 0. sLoja
    ''' picks the filter: empty gives every store, text whose first character
    ''' Publicas.objAUX.TestNumero accepts gives an exact code match, and other text a name prefix
    ''' match.
    ''' </summary>
    Public Shared Function Loja(Optional ByVal sLoja As String = "") As String
        Try
            Loja = " SELECT " & vbCrLf & _
                                     " E.COD_LOJA, " & vbCrLf & _
                                     " E.DSC_LOJA, " & vbCrLf & _
                                     " E.DTA_ULT_ALTERACAO, " & vbCrLf & _
                                     " E.FLAG_EMPRESA, " & vbCrLf & _
                                     " E.COD_GRUPO, " & vbCrLf & _
                                     " E.QTD_PARCELAS, " & vbCrLf & _
                                     " E.DSC_RAZAO_SOCIAL, " & vbCrLf & _
                                     " E.NRO_CNPJ, " & vbCrLf & _
                                     " E.NRO_IMOVEL, " & vbCrLf & _
                                     " E.DSC_EMAIL, " & vbCrLf & _
                                     " E.DSC_FANTASIA, " & vbCrLf & _
                                     " E.DSC_BAIRRO, " & vbCrLf & _
                                     " E.DSC_ENDERECO, " & vbCrLf & _
                                     " E.NRO_CEP, " & vbCrLf & _
                                     " E.DSC_MUNICIPIO, " & vbCrLf & _
                                     " E.NRO_DDD, " & vbCrLf & _
                                     " E.NRO_TELEFONE, " & vbCrLf & _
                                     " E.UF, " & vbCrLf & _
                                     " E.DSC_INSCRICAO_ESTADUAL, " & vbCrLf & _
                                     " CONVERT(VARCHAR, E.PWD_EMAIL) AS PWD_EMAIL, " & vbCrLf & _
                                     " E.SMTP_EMAIL, " & vbCrLf & _
                                     " E.COD_RAMO, " & vbCrLf & _
                                     " ISNULL(E.NRO_PORTA,0) NRO_PORTA, " & vbCrLf & _
                                     " E.NRO_IP, " & vbCrLf & _
                                     " E.DSC_BANCO, " & vbCrLf & _
                                     " E.DSC_USUARIO, " & vbCrLf & _
                                     " E.PWD_BANCO, " & vbCrLf & _
                                     " E.NRO_LICENCA, " & vbCrLf & _
                                     " E.DDD_FAX, " & vbCrLf & _
                                     " E.NRO_FAX, " & vbCrLf & _
                    " E.COD_REGIME, " & vbCrLf &
                    " R.DSC_REGIME, " & vbCrLf &
                                     " E.COD_VERSAO, " & vbCrLf & _
                                     " E.COD_VERSAO_COFINS, " & vbCrLf & _
                                     " E.COD_SUFRAMA,"  & vbCrLf &
                                     " E.COD_ATIVIDADE," & vbCrLf &
                                     " E.COD_PERFIL,    " & vbCrLf &
                                     " E.FLG_FISCAL, " & vbCrLf & _
                                     " E.DSC_MAQUINA, " & vbCrLf & _
                                     " E.DSC_CONTATO " & vbCrLf & _
                    " FROM TB_EMPRESAS E " & vbCrLf &
                    " LEFT OUTER JOIN TB_REGIME R ON " & vbCrLf &
                    " R.COD_REGIME = E.COD_REGIME " & vbCrLf

            ' A value made only of spaces passes this test but fails both branches below, so no
            ' WHERE is added and every store is listed.
            If sLoja <> String.Empty Then
                ' AndAlso lets Substring run only after the trimmed text is known to be non-empty,
                ' so sLoja has at least one character. The first character is taken as given,
                ' without trimming; for example "12" becomes E.COD_LOJA = '12'.
                If Not sLoja.Trim = String.Empty AndAlso Publicas.objAUX.TestNumero(sLoja.Substring(0, 1)) Then
                    Loja &= " WHERE " & vbCrLf & _
                            " E.COD_LOJA = '" & Replace(sLoja, "'", "''") & "' "
                ElseIf Trim(sLoja) <> String.Empty Then
                    ' The name is matched as a prefix: "Cen" becomes E.DSC_LOJA like 'Cen%'. A %
                    ' or _ in the input still acts as a LIKE wildcard, since only quotes are
                    ' doubled.
                    Loja &= " WHERE " & vbCrLf & _
                            " E.DSC_LOJA like '" & Replace(sLoja, "'", "''") & "%' "
                End If
            End If

            ' ORDER BY must come after any WHERE, so it is appended last.
            Loja &= " ORDER BY E.DSC_LOJA"
        Catch ex As Exception
            Loja = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists only stores flagged 'M' in FLAG_EMPRESA, with fewer columns than Loja and no regime
    ''' join, ordered by name.
    ''' </summary>
    Public Shared Function Loja_Multiloja() As String
        Try
            Loja_Multiloja = " SELECT " & vbCrLf & _
                             " COD_LOJA, " & vbCrLf & _
                             " DSC_LOJA, " & vbCrLf & _
                             " DTA_ULT_ALTERACAO, " & vbCrLf & _
                             " FLAG_EMPRESA, " & vbCrLf & _
                             " COD_GRUPO, " & vbCrLf & _
                             " QTD_PARCELAS, " & vbCrLf & _
                             " DSC_RAZAO_SOCIAL, " & vbCrLf & _
                             " NRO_CNPJ, " & vbCrLf & _
                             " NRO_IMOVEL, " & vbCrLf & _
                             " DSC_EMAIL, " & vbCrLf & _
                             " DSC_FANTASIA, " & vbCrLf & _
                             " DSC_BAIRRO, " & vbCrLf & _
                             " DSC_ENDERECO, " & vbCrLf & _
                             " NRO_CEP, " & vbCrLf & _
                             " DSC_MUNICIPIO, " & vbCrLf & _
                             " NRO_DDD, " & vbCrLf & _
                             " NRO_TELEFONE, " & vbCrLf & _
                             " UF, " & vbCrLf & _
                             " DSC_INSCRICAO_ESTADUAL " & vbCrLf & _
                             " FROM TB_EMPRESAS " & vbCrLf & _
                             " WHERE " & vbCrLf & _
                             " FLAG_EMPRESA = 'M' " & vbCrLf & _
                             " ORDER BY DSC_LOJA"
        Catch ex As Exception
            Loja_Multiloja = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reads MVA rows with NULL percentages reported as 0. Both filters are optional: an empty
    ''' sCodLoja or sIdeMva drops that condition, and with both empty every row of TB_MVA is
    ''' returned. COD_LOJA is filtered on but not selected.
    ''' </summary>
    Public Shared Function Mva(ByVal sCodLoja As String, ByVal sIdeMva As String) As String
        Try
            Mva = " SELECT " & vbCrLf & _
                  " COD_MVA, " & vbCrLf & _
                  " DSC_MVA, " & vbCrLf & _
                  " ISNULL(PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbCrLf &
                  " ISNULL(PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL " & vbCrLf & _
                  " FROM TB_MVA "

            If sCodLoja <> String.Empty Then
                ' The base text has no WHERE, so the first filter added opens one and the second
                ' joins with AND: sCodLoja 'L1' and sIdeMva '7' give WHERE COD_LOJA = 'L1' AND
                ' COD_MVA = '7'.
                If Mva.IndexOf("WHERE") >= 0 Then
                    Mva &= " AND COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "
                Else
                    Mva &= " WHERE COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "
                End If
            End If

            ' The same test now sees the WHERE added for the store, if any, and picks AND or WHERE
            ' accordingly.
            If sIdeMva <> String.Empty Then
                If Mva.IndexOf("WHERE") >= 0 Then
                    Mva &= " AND COD_MVA = '" & Replace(sIdeMva, "'", "''") & "' "
                Else
                    Mva &= " WHERE COD_MVA = '" & Replace(sIdeMva, "'", "''") & "' "
                End If
            End If
        Catch ex As Exception
            Mva = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists every catalogue column of type DECIMAL or NUMERIC whose scale is 3, with its
    ''' precision, owning table name and type name. SYS.COLUMNS also covers views and other objects,
    ''' for which the SYS.TABLES subquery yields NULL. The two subquery columns have no alias, so
    ''' readers must take them by position: the third is the table, the fourth the type.
    ''' </summary>
    Public Shared Function MudaCasas() As String
        Try
            MudaCasas = "SELECT " & vbCrLf &
                        " NAME, " & vbCrLf &
                        " PRECISION, " & vbCrLf &
                        " (SELECT NAME FROM SYS.TABLES WHERE OBJECT_ID = SYS.COLUMNS.OBJECT_ID), " & vbCrLf &
                        " (SELECT NAME FROM SYS.TYPES WHERE SYSTEM_TYPE_ID = SYS.COLUMNS.SYSTEM_TYPE_ID)  " & vbCrLf &
                        " FROM SYS.COLUMNS " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " SCALE = 3 AND " & vbCrLf &
                        " SYSTEM_TYPE_ID IN (SELECT SYSTEM_TYPE_ID FROM SYS.TYPES WHERE NAME IN ('DECIMAL','NUMERIC'))"
        Catch ex As Exception
            MudaCasas = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Reads one invoice number of a store, excluding statuses 'C' and 'D'. Declared without As, so
    ''' the function's type is Object although it always holds a String. Values are quoted with
    ''' single quotes doubled; series and model filters are skipped when empty, and VB treats a
    ''' Nothing string as equal to String.Empty in these tests. There is no Try.
    ''' </summary>
    Public Shared Function Nfe(ByVal sCodloja As String, ByVal sNroNfe As String, ByVal sNroSerie As String, ByVal sNroModelo As String)
        Nfe = " SELECT " & vbCrLf &
              " NRO_NFE, " & vbCrLf &
              " COD_LOJA, " & vbCrLf &
              " STS_NFE, " & vbCrLf &
              " NRO_MODELO, NRO_SERIE, " & vbCrLf &
              " COD_USUARIO_SISTEMA, " & vbCrLf &
              " DTA_ULT_ALTERACAO " & vbCrLf &
              " FROM TB_NFE " & vbCrLf &
              " WHERE " & vbCrLf &
              " COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND " & " " & vbCrLf &
              " NRO_NFE = '" & Replace(sNroNfe, "'", "''") & "' AND " & vbCrLf
        ' Each optional condition ends in AND, and the fixed status test below closes the chain,
        ' so the WHERE is valid whichever filters are present.
        If sNroSerie <> String.Empty Then
            Nfe &= " NRO_SERIE = '" & Replace(sNroSerie, "'", "''") & "' AND " & vbCrLf
        End If
        If sNroModelo <> String.Empty Then
            Nfe &= " NRO_MODELO = '" & Replace(sNroModelo, "'", "''") & "' AND " & vbCrLf
        End If
        ' NOT IN yields unknown for a NULL status, so rows whose STS_NFE is NULL are not returned
        ' either: only rows with a non-NULL status other than 'C' or 'D' match.
        Nfe &= " STS_NFE NOT IN('C','D') " & vbCrLf
    End Function

End Class
