' Builds SQL Server SELECT statements as plain strings for stock-movement screens, covering
' movement items with their fiscal data, fiscal operations by classification, transfer items,
' product lots, the next movement number and the movement list. No function here opens a
' connection or runs anything; each only returns text. Values named with @ stay as placeholders
' that the command running the text must bind, while string arguments are written straight into
' the SQL after each single quote is doubled. Every function catches any exception while building
' and returns String.Empty, so callers must treat an empty result as a failed build.
Imports Conexao.Comand
Imports Conexao.Conex
Imports System.Data.SqlClient
Imports Auxiliares.Validacao
Imports FormPro001.ClassLoteProduto
Imports ClassNota.ClassNotaFiscal

Partial Public Class CommandMovimentacao

    Public Shared Function SelDevNotaProduto(sEstado As String, sCnpj As String, bPedido As Boolean) As String
        Try
            ' Item columns come first; ISNULL turns missing discounts, values and quantities into
            ' 0, except QTD_EMBALAGEM, which falls back to 1. Several columns are renamed, such as
            ' VLR_IPI_MOV, PER_SITUACAO_MOV, COD_MVA_MOV and VLR_DESC, so they don't clash with
            ' the fiscal-operation columns added later. The last piece ends with a comma because
            ' more columns are appended below.
            SelDevNotaProduto = " SELECT" & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.COD_PRODUTO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_1,0)AS PER_DESC_1," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_2,0) AS PER_DESC_2," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_3,0) AS PER_DESC_3," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL,0) AS VLR_DESC," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE,0) AS VLR_BASE," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASEST,0) AS VLR_BASEST," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE,0) AS QTD_ESTOQUE," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR,0)AS QTD_ESTOQUE_ANTERIOR," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.DIA_DURACAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.DTA_DURACAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.IDE_MAQUINA," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) AS VLR_PMU," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_COMPRA,0)AS VLR_COMPRA," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_IPI,0) AS VLR_IPI_MOV," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.COD_UNIDADE," & vbCrLf _
                                   & " TB_PRODUTO_BASICO.COD_UNIDADE AS UNIDADE_BASICO," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO,0) AS  PER_TRIBUTACAO," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.PER_SITUACAO,0) AS PER_SITUACAO_MOV, " & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ICMS,0) AS VLR_ICMS," & vbCrLf _
                                   & " (TB_ITENS_MOVIMENTACAO.COD_MVA) AS COD_MVA_MOV," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_MVA,0)AS VLR_MVA," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.NRO_CGCPF," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_RECEBIDO,0) AS QTD_RECEBIDO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.FLG_CGCPF," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.DSC_OPERACAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE,0) AS VLR_BASE," & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.FLG_PRIMEIRO," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.FLG_CONTROLE," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.NRO_LOTE," & vbCrLf _
                                   & " TB_ITENS_MOVIMENTACAO.NRO_CFOP, " & vbCrLf _
                                   & " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESPESAS,0) AS VLR_DESPESAS," & vbCrLf _
                                   & " TB_MOVIMENTACAO.COD_USUARIO," & vbCrLf _
                                   & " TB_FABRICANTE.DSC_FANTASIA," & vbCrLf _
                                   & " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO," & vbCrLf _
                                   & " TB_PRODUTO_BASICO.COD_CLASSIFICACAO," & vbCrLf _
                                   & " TB_CLASSIFICACAO.DSC_CLASSIFICACAO," & vbCrLf


            ' Adds the CEST, CFOP description, reduction percentage and COD_MS columns, each with
            ' an empty or zero fallback, so items missing those joined rows still give usable
            ' values.
            SelDevNotaProduto &= " ISNULL(TB_PRODUTO_BASICO.DSC_CEST,'') AS DSC_CEST, " & vbCrLf _
                                   & " TB_CFOP.DSC_CFOP, " & vbCrLf _
                                   & " ISNULL(TB_REDUCAO.PER_REDUCAO,0) AS PER_REDUCAO, " & vbCrLf _
                                   & " ISNULL(TB_CONTROLADO.COD_MS,'') AS COD_MS, " & vbCrLf

            ' The fiscal-operation columns get their own aliases, such as VLR_IPI_OPE and
            ' PER_TRIB_OPER, so the caller can compare the operation's rates with the rates stored
            ' on the item. The final column has no trailing comma because FROM comes next.
            SelDevNotaProduto &= " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI_OPE, " & vbCrLf _
                                   & " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIB_OPER, " & vbCrLf _
                                   & " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SIT_OPER, " & vbCrLf _
                                   & " ISNULL(TB_OPERACAO_FISCAL.COD_TRIBUTACAO,'') AS COD_TRIB_OPER, " & vbCrLf _
                                   & " ISNULL(TB_OPERACAO_FISCAL.COD_SITUACAO,'') AS COD_SIT_OPER " & vbCrLf

            ' TB_MOVIMENTACAO is the driving table, and every other table is joined to it with
            ' LEFT OUTER JOIN, so a matching movement header is returned even when a related row
            ' is missing.
            SelDevNotaProduto &= " FROM TB_MOVIMENTACAO" & vbCrLf

            ' With bPedido, the manufacturer is found through the note that matches the movement's
            ' order number, note timestamp and store. Without it, the manufacturer comes straight
            ' from the movement's COD_RELACIONADO.
            If bPedido Then
                SelDevNotaProduto &= " LEFT OUTER JOIN TB_NOTA ON " & vbCrLf _
                & " TB_NOTA.IDE_PEDIDO  = TB_MOVIMENTACAO.NRO_PEDIDO AND " & vbCrLf _
                & " TB_NOTA.DTA_HRA_NOTA = TB_MOVIMENTACAO.DTA_HRA_NOTA AND " & vbCrLf _
                & " TB_NOTA.COD_LOJA = TB_MOVIMENTACAO.COD_LOJA" & vbCrLf _
                & " LEFT OUTER JOIN TB_FABRICANTE" & vbCrLf _
                & " ON  TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA" & vbCrLf
            Else
                ' This branch skips TB_NOTA entirely, so no note columns are available in this
                ' case. The SELECT list above takes no columns from TB_NOTA, so both branches
                ' return the same column set.
                SelDevNotaProduto &= " LEFT OUTER JOIN TB_FABRICANTE" & vbCrLf _
                & " ON  TB_FABRICANTE.COD_FABRICANTE = TB_MOVIMENTACAO.COD_RELACIONADO" & vbCrLf
            End If

            ' Items are matched on movement number, store and movement date together.
            ' TB_CONTROLADO is read WITH NOLOCK, so its rows may reflect uncommitted changes.
            ' TB_PRODUTO_ESTOQUE is joined, but none of its columns are selected.
            SelDevNotaProduto &= " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO" & vbCrLf _
             & " ON TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_MOVIMENTACAO.NRO_MOVIMENTACAO" & vbCrLf _
             & " AND TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_MOVIMENTACAO.COD_LOJA AND " & vbCrLf _
             & " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_MOVIMENTACAO.DTA_MOVIMENTACAO " & vbCrLf _
             & " LEFT OUTER JOIN TB_PRODUTO_BASICO" & vbCrLf _
             & " ON TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO" & vbCrLf _
             & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf _
             & " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf _
             & " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf _
             & " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) ON " & vbCrLf _
             & " TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO AND" & vbCrLf _
             & " TB_CONTROLADO.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA" & vbCrLf _
             & " LEFT OUTER JOIN TB_CLASSIFICACAO" & vbCrLf _
             & " ON TB_PRODUTO_BASICO.COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO " & vbCrLf

            ' The CFOP description is matched through the item's NRO_CFOP. The reduction row is
            ' matched per product and store, also read with NOLOCK.
            SelDevNotaProduto &= " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf _
           & " TB_CFOP.COD_CFOP = TB_ITENS_MOVIMENTACAO.NRO_CFOP " & vbCrLf _
           & " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) ON " & vbCrLf _
           & " TB_REDUCAO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf _
           & " TB_REDUCAO.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf

            ' Only fiscal operations of type 'D' with FLG_OPERACAO 'S' are joined, for the
            ' product's classification and store, plus the given state and CNPJ/CPF flag. Both
            ' values are embedded with single quotes doubled; for example, a state written as A'B
            ' becomes 'A''B' in the SQL. If several rows match, each item is repeated once per
            ' row.
            SelDevNotaProduto &= " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON" & vbCrLf _
             & " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf _
             & " TB_OPERACAO_FISCAL.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf _
             & " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = 'D' AND " & vbCrLf _
             & " TB_OPERACAO_FISCAL.FLG_OPERACAO = 'S' AND " & vbCrLf _
             & " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & Replace(sEstado, "'", "''") & "' AND " & vbCrLf _
             & " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & Replace(sCnpj, "'", "''") & "' " & vbCrLf

            ' The filters use only header columns, so the five bound values select one movement,
            ' and each of its items becomes one result row. A movement with no items still returns
            ' one row, with the item columns set to NULL or to their ISNULL fallbacks.
            SelDevNotaProduto &= " WHERE" & vbCrLf _
                & " TB_MOVIMENTACAO.NRO_MOVIMENTACAO= @NROMOVIMENTACAO AND" & vbCrLf _
                & " TB_MOVIMENTACAO.DTA_HRA_NOTA = @DTAHRANOTA AND" & vbCrLf _
                & " TB_MOVIMENTACAO.DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND" & vbCrLf _
                & " TB_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE = @CODOCORRENCIAESTOQUE AND" & vbCrLf _
                & " TB_MOVIMENTACAO.COD_LOJA = @CODLOJA"
        Catch ex As Exception
            ' Any error while concatenating the text ends here, and the caller gets an empty
            ' string instead of partial SQL.
            SelDevNotaProduto = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the query for fiscal operations linked to one classification code, narrowed by
    ''' store, operation flag, operation type, state and CNPJ/CPF flag. Every argument is embedded
    ''' as a quoted literal with its single quotes doubled, so this query needs no bound parameters.
    ''' </summary>
    Public Shared Function SelectOperacao(sNcm As String, sCodloja As String, sFlgOperacao As String, sTipoOperacao As String,
                                            sFlgEstado As String, sCnpj As String) As String
        Try
            ' The WHERE clause filters on TB_OPERACAO_FISCAL columns, so classifications without a
            ' matching operation are dropped even though the join is an outer join. CFOP is joined
            ' through IDE_CFOP here, while SelDevNotaProduto joins it through COD_CFOP.
            SelectOperacao = " SELECT " & vbCrLf _
                                 & " TB_CLASSIFICACAO.COD_CLASSIFICACAO," & vbCrLf _
                                 & " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.IDE_CFOP," & vbCrLf _
                                 & " TB_CFOP.COD_CFOP, " & vbCrLf _
                                 & " TB_CFOP.DSC_CFOP, " & vbCrLf _
                                 & " TB_CFOP.TIP_CFOP, " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.COD_TRIBUTACAO," & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO," & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf _
                                 & " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf _
                                 & " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf _
                                 & " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI, " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.COD_PIS, TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.DSC_OPERACAO " & vbCrLf _
                                 & " FROM TB_CLASSIFICACAO " & vbCrLf _
                                 & " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO " & vbCrLf _
                                 & " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf _
                                 & " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf _
                                 & " WHERE " & vbCrLf _
                                 & " TB_CLASSIFICACAO.COD_CLASSIFICACAO='" & Replace(sNcm, "'", "''") & "' AND " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.COD_LOJA ='" & Replace(sCodloja, "'", "''") & "' AND " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO ='" & Replace(sTipoOperacao, "'", "''") & "' AND " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.FLG_OPERACAO='" & Replace(sFlgOperacao, "'", "''") & "' AND " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & Replace(sFlgEstado, "'", "''") & "' AND " & vbCrLf _
                                 & " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & Replace(sCnpj, "'", "''") & "' "

        Catch ex As Exception
            ' Returns String.Empty on any error, such as building the text from an argument that
            ' is Nothing.
            SelectOperacao = String.Empty
        End Try
    End Function

    Public Shared Function SelectItens(sTipo As String) As String

        Try

            ' The user code is taken from a bound parameter and not from the table, so every row
            ' carries the same value. DSC_LOJA is the origin store's trade name and DSC_MOV is the
            ' destination store's.
            SelectItens = " SELECT " & vbCrLf _
                       & " ORIGEM.DSC_FANTASIA AS DSC_LOJA, " & vbCrLf _
                       & " DEST.DSC_FANTASIA AS DSC_MOV, " & vbCrLf _
                       & " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf _
                       & " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf _
                       & " @CODUSUARIO AS COD_USUARIO, " & vbCrLf _
                       & " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO, " & vbCrLf

            ' A Nothing sTipo makes ToUpper throw, which is caught, and the function returns
            ' String.Empty. A value other than E, P or S matches no Case, so no quantity columns
            ' are added.
            Select Case sTipo.ToUpper
                Case "E"

                    ' For "E", the current row's QTD_PEDIDO is reported as QTD_ATENDIDO. The
                    ' ordered and received quantities are each read by a subquery on the same
                    ' movement number and flag, at @DTAPEDIDO and @DTARECEBIDO, falling back to 0
                    ' when no row matches. Each subquery must return at most one row per product,
                    ' or SQL Server raises an error.
                    SelectItens &= " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf _
                                    & " WHERE " & vbCrLf _
                                    & " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbCrLf _
                                    & " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbCrLf _
                                    & " DTA_MOVIMENTACAO = @DTAPEDIDO AND " & vbCrLf _
                                    & " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTD_PEDIDO , " & vbCrLf _
                                    & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) QTD_ATENDIDO, " & vbCrLf _
                                    & " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf _
                                    & " WHERE " & vbCrLf _
                                    & " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbCrLf _
                                    & " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbCrLf _
                                    & " DTA_MOVIMENTACAO = @DTARECEBIDO AND " & vbCrLf _
                                    & " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTD_RECEBIDO , "
                ' For "P", all three quantities come straight from the current row, with NULLs
                ' turned into 0, so no extra date parameters are needed.
                Case "P"

                    SelectItens &= " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) QTD_PEDIDO, " & vbCrLf _
                                & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ATENDIDO,0) QTD_ATENDIDO, " & vbCrLf _
                                & " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_RECEBIDO,0) QTD_RECEBIDO, "
                ' For "S", QTD_PEDIDO comes from the current row. The attended and received
                ' quantities are read from the rows dated @DTAATENDIDO and @DTARECEBIDO, so this
                ' branch needs those two parameters bound.
                Case "S"

                    SelectItens &= " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) QTD_PEDIDO, " & vbCrLf _
                                 & " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf _
                                 & " WHERE " & vbCrLf _
                                 & " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbCrLf _
                                 & " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbCrLf _
                                 & " DTA_MOVIMENTACAO = @DTAATENDIDO AND " & vbCrLf _
                                 & " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTD_ATENDIDO , " & vbCrLf _
                                 & " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf _
                                 & " WHERE " & vbCrLf _
                                 & " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbCrLf _
                                 & " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbCrLf _
                                 & " DTA_MOVIMENTACAO = @DTARECEBIDO AND " & vbCrLf _
                                 & " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTD_RECEBIDO , "
            End Select

            ' Each branch above ends with a comma, so these closing columns can follow any of
            ' them. The store joins use only bound codes, so each matches at most the rows for
            ' those store codes. The unqualified NRO_MOVIMENTACAO, DTA_MOVIMENTACAO and
            ' FLG_MOVIMENTACAO in the WHERE clause refer to TB_ITENS_MOVIMENTACAO, since none of
            ' the joined tables in the outer query has those columns.
            SelectItens &= " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbCrLf _
                        & " TB_ITENS_MOVIMENTACAO.VLR_PMU, " & vbCrLf _
                        & " @DTAMOV AS DTA_MOVIMENTACAO, " & vbCrLf _
                        & " TB_PRODUTO_BASICO.DSC_PRODUTO AS DSC_CADASTRO " & vbCrLf _
                        & " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf _
                        & " LEFT OUTER JOIN TB_EMPRESAS DEST ON " & vbCrLf _
                        & " DEST.COD_LOJA = @CODLOJADESTINO " & vbCrLf _
                        & " LEFT OUTER JOIN TB_EMPRESAS ORIGEM ON " & vbCrLf _
                        & " ORIGEM.COD_LOJA = @CODLOJAORIGEM " & vbCrLf _
                        & " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf _
                        & " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf _
                        & " WHERE  " & vbCrLf _
                        & " NRO_MOVIMENTACAO = @NROTRANSLOJA AND " & vbCrLf _
                        & " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbCrLf _
                        & " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO " & vbCrLf

        Catch ex As Exception
            ' Also returns String.Empty when sTipo is Nothing, as explained above.
            SelectItens = String.Empty
        End Try

    End Function

    Public Shared Function SelectLote(sLote As String, sDtFab As String, sDtVenc As String, bAtivo As String) As String
        Try

            ' NRO_LOTE, the two dates and QTA_ENTRADA are each returned twice, once under their
            ' own name and once under an alias (LOTE, VENCIMENTO, FABRICACAO, QTD), so a row
            ' offers both names to whatever reads it.
            SelectLote = "SELECT " & vbCrLf _
                       & " NRO_LOTE," & vbCrLf _
                       & " NRO_LOTE AS LOTE," & vbCrLf _
                       & " COD_PRODUTO," & vbCrLf _
                       & " STATUS_LOTE," & vbCrLf _
                       & " ISNULL(QTA_LOTE, 0) AS QTA_LOTE," & vbCrLf _
                       & " COD_LOJA," & vbCrLf _
                       & " DTA_VENCIMENTO," & vbCrLf _
                       & " DTA_FABRICACAO," & vbCrLf _
                       & " DTA_VENCIMENTO AS VENCIMENTO," & vbCrLf _
                       & " DTA_FABRICACAO AS FABRICACAO," & vbCrLf _
                       & " DTA_ULT_ALTERACAO," & vbCrLf _
                       & " NRO_MOVIMENTACAO," & vbCrLf _
                       & " DTA_MOVIMENTACAO," & vbCrLf _
                       & " QTA_ENTRADA AS QTD," & vbCrLf _
                       & " QTA_ENTRADA" & vbCrLf _
                       & " FROM TB_LOTE " & vbCrLf _
                       & " WHERE" & vbCrLf _
                       & " COD_LOJA=@CODLOJA" & vbCrLf _
                       & " AND COD_PRODUTO=@CODPRODUTO " & vbCrLf

            ' An exact lot-number match, with quotes doubled. This line adds no line break, but
            ' the next condition starts with a space, so the SQL stays valid.
            If sLote <> String.Empty Then
                SelectLote &= " AND NRO_LOTE='" & Replace(sLote, "'", "''") & "'"
            End If

            ' When set, keeps only lots with STATUS_LOTE 'A'. VB converts the String to Boolean
            ' here; text it cannot convert throws, and the catch then returns String.Empty.
            If bAtivo Then
                SelectLote &= " AND STATUS_LOTE='A'" & vbCrLf
            End If

            ' Dates are compared as embedded text, so the SQL Server date format and language
            ' settings decide how they are read. For example, 01/02/2024 may mean January 2 or
            ' February 1.
            If sDtFab <> String.Empty Then
                SelectLote &= " AND DTA_FABRICACAO = '" & Replace(sDtFab, "'", "''") & "'" & vbCrLf
            End If

            If sDtVenc <> String.Empty Then
                SelectLote &= " AND DTA_VENCIMENTO = '" & Replace(sDtVenc, "'", "''") & "'" & vbCrLf
            End If

            ' ORDER BY is appended after all optional filters, so it must stay the last piece.
            ' Lots come back ordered by due date, earliest first.
            SelectLote &= " ORDER BY DTA_VENCIMENTO" & vbCrLf


        Catch ex As Exception
            ' Returns String.Empty if anything fails while the query is being built.
            SelectLote = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Função para obter o numero da movimentação
    ''' </summary>
    Public Shared Function SelectMax(sCodLoja As String) As String
        ' Returns the query for the next movement number in one store. The number is computed when
        ' the query runs, so two sessions that read it before either inserts get the same value.
        Try
            ' NRO_MOVIMENTACAO is cast to INT before MAX, so values compare as numbers rather than
            ' text; for example, '9' and '10' give 10 and the result is 11. A store with no
            ' movements gives ISNULL(NULL,0)+1 = 1.
            SelectMax = " SELECT " & vbCrLf _
                                       & " ISNULL(MAX(CAST(NRO_MOVIMENTACAO AS INT)),0) + 1 AS NRO_MOVIMENTACAO " & vbCrLf _
                                       & " FROM TB_MOVIMENTACAO " & vbCrLf _
                                       & " WHERE " & vbCrLf _
                                       & " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'"
        Catch ex As Exception
            ' Returns String.Empty if building fails, for example when the store code is Nothing.
            SelectMax = String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Returns the query for the header fields of every movement in every store, ordered by
    ''' movement date. It has no filter and no parameters.
    ''' </summary>
    Public Shared Function SelectMov() As String
        Try
            ' No WHERE clause is applied, so the result grows with the whole table.
            SelectMov = " SELECT  " & vbCrLf _
                                   & " NRO_MOVIMENTACAO, " & vbCrLf _
                                   & " DTA_MOVIMENTACAO, " & vbCrLf _
                                   & " COD_LOJA, " & vbCrLf _
                                   & " DSC_MOVIMENTACAO, " & vbCrLf _
                                   & " COD_USUARIO, " & vbCrLf _
                                   & " NRO_NOTA, " & vbCrLf _
                                   & " DTA_HRA_NOTA, " & vbCrLf _
                                   & " FLG_OPERACAO, " & vbCrLf _
                                   & " VLR_OPERACAO, " & vbCrLf _
                                   & " DTA_ULT_ALTERACAO, " & vbCrLf _
                                   & " NRO_PEDIDO " & vbCrLf _
                                   & " FROM TB_MOVIMENTACAO  " & vbCrLf _
                                   & " ORDER BY DTA_MOVIMENTACAO " & vbCrLf
        Catch ex As Exception
            ' Returns String.Empty on any error, the same as every other builder here.
            SelectMov = String.Empty
        End Try
    End Function

End Class
