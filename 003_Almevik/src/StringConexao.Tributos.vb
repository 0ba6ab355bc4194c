' Builds SQL Server command text for tax codes, states, units, CFOP codes, orders, store
' transfers, purchase history and configuration entries. No function runs a query: each one
' returns a string that the caller executes. Most rely on named @ parameters that the caller must
' bind. TBCofins, TBPis and TransLojaProd instead splice caller values into the text as quoted
' literals, doubling any apostrophe. The functions share no state. Each one wraps its building in
' Try/Catch and returns String.Empty when an exception occurs, so callers should treat an empty
' result as a build failure rather than as a query.
Partial Public Class StringConexao

    Public Shared Function SelectTrib() As String
        Dim sSql As String
        sSql = String.Empty
        Try
            sSql = " SELECT " & vbNewLine &
                   " DSC_TRIBUTACAO " & vbNewLine &
                   " FROM TB_TRIBUTACAO " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_TRIBUTACAO = @CODTRIBUTACAO"
        Catch ex As Exception
            ' Concatenating constant strings cannot realistically throw, so this branch mainly
            ' keeps every function in this class on the same empty-on-failure convention.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    Public Shared Function SelectUf() As String
        Dim sSql As String
        sSql = String.Empty
        Try
            sSql = " SELECT " & vbNewLine &
                   " DSC_UF " & vbNewLine &
                   " FROM TB_UF " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " UF = @UF "                     ' parameter : UF
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    Public Shared Function SelectUnidade() As String
        Dim sSql As String
        sSql = String.Empty
        Try
            sSql = " SELECT " & vbNewLine &
                   " COD_UNIDADE, " & vbNewLine &
                   " DSC_UNIDADE " & vbNewLine &
                   " FROM TB_UNIDADE " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_UNIDADE = @CODUNIDADE "    '  parameter  @codUnidade
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    Public Shared Function SelectPrdDet() As String
        Dim sSql As String
        sSql = String.Empty
        Try
            sSql = " SELECT " & vbNewLine &
                   " COD_DETALHE, " & vbNewLine &
                   " DSC_DETALHE, " & vbNewLine &
                   " STATUS_DETALHE, " & vbNewLine &
                   " DSC_OBS1, " & vbNewLine &
                   " DTA_ULT_ALTERACAO " & vbNewLine &
                   " FROM TB_PRODUTO_DETALHE " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_DETALHE = @CODDETALHE "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Looks up a CFOP row by its code, COD_CFOP, rather than by the IDE_CFOP identifier that
    ''' UpdateCfop uses as its key. The result includes IDE_CFOP, so a caller can read it here
    ''' before building an update.
    ''' </summary>
    Public Shared Function SelectCfop() As String
        Dim sSql As String
        sSql = String.Empty
        Try
            sSql = " SELECT " & vbNewLine &
                   " IDE_CFOP, " & vbNewLine &
                   " COD_CFOP, " & vbNewLine &
                   " DSC_CFOP, " & vbNewLine &
                   " TIP_CFOP, " & vbNewLine &
                   " FLAG_CFOP, " & vbNewLine &
                   " DTA_ULT_ALTERACAO " & vbNewLine &
                   " FROM TB_CFOP " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_CFOP =@CODCFOP "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    Public Shared Function StatusPedido() As String
        Dim sSql As String
        sSql = String.Empty
        Try
            sSql = " UPDATE TB_PEDIDO SET " & vbNewLine &
                   " STATUS_PEDIDO = @STATUSPEDIDO " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " NRO_PEDIDO = @NROPEDIDO AND " & vbNewLine &
                   " IDE_PEDIDO = @IDEPEDIDO AND " & vbNewLine &
                   " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function


#Region "Nova Configuração Fiscal"

    ''' <summary>
    ''' Lists COFINS rows with optional filters. An empty code or flag means that filter is not
    ''' applied. A NULL rate is returned as 0, so readers of PER_COFINS never see DBNull.
    ''' </summary>
    Public Shared Function TBCofins(ByVal sCodCofins As String, ByVal sFlagCofins As String) As String
        Dim sSql As String
        sSql = String.Empty
        Try


            ' The base text ends at the FROM clause with no WHERE, so the filters below decide
            ' whether a WHERE is opened.
            sSql = " SELECT " & vbNewLine &
                   " COD_COFINS , " & vbNewLine &
                   " ISNULL(PER_COFINS, 0) AS PER_COFINS , " & vbNewLine &
                   " FLAG_COFINS,  " & vbNewLine &
                   " DTA_ULT_ALTERACAO " & vbNewLine &
                   " FROM TB_COFINS "
            ' The code goes in as a literal, with each apostrophe doubled. For example, sCodCofins
            ' = "A'B" becomes COD_COFINS = 'A''B'.
            If sCodCofins <> String.Empty Then
                sSql += " WHERE " & vbNewLine &
                         " COD_COFINS = '" & Replace(sCodCofins, "'", "''") & "'"
            End If
            ' Worked cases: ("01", "S") gives WHERE COD_COFINS = '01' AND FLAG_COFINS = 'S'; ("",
            ' "S") gives WHERE FLAG_COFINS = 'S'; ("", "") gives no WHERE at all, and every row is
            ' listed.
            If sFlagCofins <> String.Empty Then
                ' The text is searched for an upper-case WHERE. Only the code filter above can
                ' have added one, so this tells whether the flag must be joined with AND or must
                ' open the clause itself.
                If sSql.IndexOf("WHERE") >= 0 Then
                    sSql += " AND FLAG_COFINS = '" & Replace(sFlagCofins, "'", "''") & "'"
                Else
                    sSql += " WHERE FLAG_COFINS = '" & Replace(sFlagCofins, "'", "''") & "'"
                End If
            End If
            ' The ordering is appended in every case, after whichever filters were added.
            sSql += "ORDER BY COD_COFINS "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Works the same way as TBCofins but over TB_PIS. Empty arguments skip their filter, and a
    ''' NULL PER_PIS is returned as 0.
    ''' </summary>
    Public Shared Function TBPis(ByVal sCodPis As String, ByVal sFlagPis As String) As String
        Dim sSql As String
        sSql = String.Empty
        Try


            sSql = " SELECT " & vbNewLine &
                   " COD_PIS , " & vbNewLine &
                   " ISNULL(PER_PIS, 0) AS PER_PIS , " & vbNewLine &
                   " FLAG_PIS,  " & vbNewLine &
                   " DTA_ULT_ALTERACAO " & vbNewLine &
                   " FROM TB_PIS "
            ' When a code is given it opens the WHERE clause, and the flag test below then
            ' attaches to it with AND.
            If sCodPis <> String.Empty Then
                sSql += " WHERE " & vbNewLine &
                        " COD_PIS = '" & Replace(sCodPis, "'", "''") & "'"
            End If
            ' When the code is empty, the flag is the only filter and opens the WHERE itself. For
            ' example, ("", "A") gives WHERE FLAG_PIS = 'A' ORDER BY COD_PIS.
            If sFlagPis <> String.Empty Then
                If sSql.IndexOf("WHERE") >= 0 Then
                    sSql += " AND FLAG_PIS = '" & Replace(sFlagPis, "'", "''") & "'"
                Else
                    sSql += " WHERE FLAG_PIS = '" & Replace(sFlagPis, "'", "''") & "'"
                End If
            End If
            sSql += " ORDER BY COD_PIS "

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

#End Region

    ''' <summary>
    ''' Lists store-to-store transfers with the name, address, tax and contact data of both stores.
    ''' TB_EMPRESAS is joined twice, under the aliases ORIGEM and DESTINO. Both joins are left outer
    ''' joins, so a transfer whose store is missing from TB_EMPRESAS still appears, with NULL in
    ''' that side's columns.
    ''' </summary>
    Public Shared Function Trans(ByVal bOrigem As Boolean) As String
        Dim sSql As String
        sSql = String.Empty
        Try
            sSql = " SELECT " & vbNewLine &
                   " NRO_TRANSLOJA, " & vbNewLine &
                   " COD_LOJA_ORIGEM, " & vbNewLine &
                   " COD_LOJA_DESTINO, " & vbNewLine &
                   " COD_ENTREGADO, " & vbNewLine &
                   " DSC_OBSERVACAO, " & vbNewLine &
                   " FLAG_TRANSLOJA, " & vbNewLine &
                   " DTA_PEDIDO, " & vbNewLine &
                   " DTA_ATENDIDO, " & vbNewLine &
                   " DTA_RECEBIDO, " & vbNewLine &
                   " COD_USUARIO_PEDIDO, " & vbNewLine &
                   " COD_USUARIO_ATENDIDO, " & vbNewLine &
                   " COD_USUARIO_RECEBIDO, " & vbNewLine &
                   " IDE_NOTA, " & vbNewLine &
                   " (ORIGEM.DSC_LOJA) AS DSC_ORIGEM, " & vbNewLine &
                   " (ORIGEM.DSC_RAZAO_SOCIAL) RAZAO_ORIGEM, " & vbNewLine &
                   " (ORIGEM.NRO_CNPJ) AS CNPJ_ORIGEM, " & vbNewLine &
                   " (ORIGEM.NRO_IMOVEL) AS IMOVEL_ORIGEM, " & vbNewLine &
                   " (ORIGEM.DSC_BAIRRO) AS BAIRRO_ORIGEM, " & vbNewLine &
                   " (ORIGEM.DSC_ENDERECO) AS ENDERECO_ORIGEM, " & vbNewLine &
                   " (ORIGEM.NRO_CEP) AS CEP_ORIGEM, " & vbNewLine &
                   " (ORIGEM.DSC_MUNICIPIO) AS MUNICIPIO_ORIGEM, " & vbNewLine &
                   " (ORIGEM.NRO_DDD) AS DDD_ORIGEM, " & vbNewLine &
                   " (ORIGEM.NRO_TELEFONE) AS TELEFONE_ORIGEM, " & vbNewLine &
                   " (ORIGEM.UF) AS UF_ORIGEM, " & vbNewLine &
                   " (ORIGEM.DSC_INSCRICAO_ESTADUAL) AS INsCRICAO_ORIGEM, " & vbNewLine &
                   " (DESTINO.DSC_LOJA) AS DSC_DESTINO, " & vbNewLine &
                   " (DESTINO.DSC_RAZAO_SOCIAL) RAZAO_DESTINO, " & vbNewLine &
                   " (DESTINO.NRO_CNPJ) AS CNPJ_DESTINO, " & vbNewLine &
                   " (DESTINO.NRO_IMOVEL) AS IMOVEL_DESTINO, " & vbNewLine &
                   " (DESTINO.DSC_BAIRRO) AS BAIRRO_DESTINO, " & vbNewLine &
                   " (DESTINO.DSC_ENDERECO) AS ENDERECO_DESTINO, " & vbNewLine &
                   " (DESTINO.NRO_CEP) AS CEP_DESTINO, " & vbNewLine &
                   " (DESTINO.DSC_MUNICIPIO) AS MUNICIPIO_DESTINO, " & vbNewLine &
                   " (DESTINO.NRO_DDD) AS DDD_DESTINO, " & vbNewLine &
                   " (DESTINO.NRO_TELEFONE) AS TELEFONE_DESTINO, " & vbNewLine &
                   " (DESTINO.UF) AS UF_DESTINO, " & vbNewLine &
                   " (DESTINO.DSC_INSCRICAO_ESTADUAL) AS INsCRICAO_DESTINO " & vbNewLine &
                   " FROM TB_TRANSLOJA " & vbNewLine &
                   " LEFT OUTER JOIN TB_EMPRESAS ORIGEM ON " & vbNewLine &
                   " ORIGEM.COD_LOJA = TB_TRANSLOJA.COD_LOJA_ORIGEM " & vbNewLine &
                   " LEFT OUTER JOIN TB_EMPRESAS DESTINO ON " & vbNewLine &
                   " DESTINO.COD_LOJA = TB_TRANSLOJA.COD_LOJA_DESTINO " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " FLAG_TRANSLOJA = @FLAGTRANSLOJA AND "
            ' The base text ends with a dangling AND, so exactly one store condition must follow.
            ' With True the list is filtered by the sending store, which needs @CODLOJAORIGEM.
            ' With False it is filtered by the receiving store, which needs @CODLOJADESTINO.
            ' @FLAGTRANSLOJA is required in both cases.
            If bOrigem Then
                sSql += " COD_LOJA_ORIGEM = @CODLOJAORIGEM "
            Else
                sSql += " COD_LOJA_DESTINO = @CODLOJADESTINO "
            End If
            ' Sorting by order date keeps the transfers in the sequence they were requested.
            sSql += " ORDER BY DTA_PEDIDO "


        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Builds the item list of one movement, with product, stock, fiscal, CFOP, reduction and
    ''' controlled-product data. sTipo picks how the ordered, attended and received quantities are
    ''' obtained. sEstado, sCnpj and sUFDest enter the fiscal and reduction joins as literals. If
    ''' sTipo is Nothing, ToUpper throws and the function returns String.Empty.
    ''' </summary>
    Public Shared Function TransLojaProd(ByVal sTipo As String, ByVal sEstado As String, sCnpj As String, sUFDest As String) As String
        Dim sSql As String
        sSql = String.Empty
        Try


            sSql = " SELECT " & vbNewLine &
                   " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbNewLine &
                   " TB_ITENS_MOVIMENTACAO.FLG_KIT, "
            ' The comparison uses the upper-cased type, so "e" and "E" select the same branch. The
            ' FLG_OPERACAO join further down receives sTipo exactly as passed. Any other letter
            ' adds no quantity columns at all, and the common column list follows directly.
            Select Case sTipo.ToUpper
                ' The current row supplies the attended quantity. The ordered and received
                ' quantities come from sibling rows of the same movement number and flag, dated
                ' @DTAPEDIDO and @DTARECEBIDO and matched per product. ISNULL turns a missing
                ' sibling row into 0, so the caller must bind those two dates as well.
                Case "E"
                    sSql += " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbNewLine &
                           " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = @DTAPEDIDO AND " & vbNewLine &
                           " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTE_PEDIDO , " & vbNewLine &
                           " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) QTE_ATENDIDO, " & vbNewLine &
                           " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbNewLine &
                           " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = @DTARECEBIDO AND " & vbNewLine &
                           " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTE_RECEBIDO , "
                ' All three quantities come from separate columns of the current row, so no extra
                ' date parameters are needed.
                Case "P"
                    sSql += " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) QTE_PEDIDO, " & vbNewLine &
                           " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ATENDIDO,0) QTE_ATENDIDO, " & vbNewLine &
                           " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_RECEBIDO,0) QTE_RECEBIDO, "
                ' The current row supplies the ordered quantity. The attended and received
                ' quantities are read from sibling rows dated @DTAATENDIDO and @DTARECEBIDO, again
                ' defaulting to 0 when no such row exists.
                Case "S"
                    sSql += " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) QTE_PEDIDO, " & vbNewLine &
                           " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbNewLine &
                           " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = @DTAATENDIDO AND " & vbNewLine &
                           " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTE_ATENDIDO , " & vbNewLine &
                           " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " I.NRO_MOVIMENTACAO =  @NROTRANSLOJA AND " & vbNewLine &
                           " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = @DTARECEBIDO AND " & vbNewLine &
                           " I.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO),0) AS QTE_RECEBIDO , "

            End Select
            ' Every branch above ends with a comma, so this list can follow any of them. NULL
            ' values become neutral defaults: an empty lot number, 0 for values, 1 for
            ' QTA_EMBALAGEM, and '19000101' for missing manufacture or expiry dates.
            sSql += " ISNULL(TB_ITENS_MOVIMENTACAO.NRO_LOTE,'') NRO_LOTE, " & vbNewLine &
                    " ISNULL(TB_ITENS_MOVIMENTACAO.DTA_FABRICACAO,'19000101') DTA_FABRICACAO, " & vbNewLine &
                    " ISNULL(TB_ITENS_MOVIMENTACAO.DTA_VENCIMENTO,'19000101') DTA_VENCIMENTO, " & vbNewLine &
                    " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) VLR_VENDA, " & vbNewLine &
                    " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_COMPRA,0) VLR_COMPRA, " & vbNewLine &
                    " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) VLR_PMU, " & vbNewLine &
                    " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) AS QTD_EMBALAGEM, " & vbNewLine &
                    " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbNewLine &
                    " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbNewLine &
                    " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbNewLine &
                    " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbNewLine &
                    " TB_PRODUTO_BASICO.DSC_TECNICO, " & vbNewLine &
                    " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbNewLine &
                    " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbNewLine &
                    " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO," & vbNewLine &
                    " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbNewLine &
                    " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & vbNewLine &
                    " TB_PRODUTO_ESTOQUE.FLAG_KIT," & vbNewLine &
                    " ISNULL(TB_PRODUTO_BASICO.DSC_CEST,'') AS DSC_CEST, " & vbNewLine &
                    " ISNULL(TB_OPERACAO_FISCAL.COD_ORIGEM,'0') AS COD_ORIGEM, " & vbNewLine &
                    " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & vbNewLine &
                    " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO, " & vbNewLine &
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbNewLine &
                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbNewLine &
                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & vbNewLine &
                    " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VALOR_IPI, " & vbNewLine &
                    " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbNewLine &
                    " TB_CFOP.COD_CFOP, " & vbNewLine &
                    " TB_CFOP.DSC_CFOP, " & vbNewLine &
                    " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbNewLine &
                    " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbNewLine &
                    " ISNULL(TB_REDUCAO.PER_REDUCAO,0) AS PER_REDUCAO, " & vbNewLine &
                    " ISNULL(TB_CONTROLADO.COD_MS,'') AS COD_MS " & vbNewLine
            ' Every table is read with NOLOCK. Stock is joined for the store in @CODLOJA, and
            ' controlled-product data is joined for the same store through
            ' TB_PRODUTO_ESTOQUE.COD_LOJA. Because these are left joins, an item with no stock row
            ' keeps its place in the result with NULL stock columns.
            sSql += " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) ON " & vbNewLine &
                    " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbNewLine &
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON " & vbNewLine &
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbNewLine &
                    " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbNewLine &
                    " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) ON " & vbNewLine &
                    " TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO AND" & vbNewLine &
                    " TB_CONTROLADO.COD_LOJA=TB_PRODUTO_ESTOQUE.COD_LOJA" & vbNewLine &
                    " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) ON " & vbNewLine &
                    " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbNewLine
            ' The fiscal rule is matched on the product classification, FLG_TIPO_OPERACAO 'T', the
            ' operation letter, the state flag, the document-type flag and the store. At most one
            ' rule is expected per item; if several rules match, the item row is repeated. The
            ' reduction percentage is looked up for the destination state, and the WHERE clause
            ' needs @NROTRANSLOJA, @DTAMOVIMENTACAO and @FLGMOVIMENTACAO.
            sSql += " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON " & vbNewLine &
                    " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbNewLine &
                    " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = 'T' AND " & vbNewLine &
                    " TB_OPERACAO_FISCAL.FLG_OPERACAO = '" & Replace(sTipo, "'", "''") & "' AND " & vbNewLine &
                    " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & Replace(sEstado, "'", "''") & "' AND " & vbNewLine &
                    " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & Replace(sCnpj, "'", "''") & "' AND " & vbNewLine &
                    " TB_OPERACAO_FISCAL.COD_LOJA = @CODLOJA " & vbNewLine &
                    " LEFT OUTER JOIN TB_CFOP (NOLOCK) ON " & vbNewLine &
                    " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbNewLine &
                    " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) ON " & vbNewLine &
                   " TB_REDUCAO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbNewLine &
                   " TB_REDUCAO.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                   " TB_REDUCAO.UF = '" & Replace(sUFDest, "'", "''") & "' " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = @NROTRANSLOJA AND " & vbNewLine &
                   " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbNewLine &
                   " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = @FLGMOVIMENTACAO " & vbNewLine &
                   " ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO "

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Returns purchase history for one product. With True it gives a short history list. With
    ''' False it gives the single most recent purchase other than the invoice being edited, or the
    ''' most recent purchase of any invoice when no other exists.
    ''' </summary>
    Public Shared Function UltimaCompra(bCurva As Boolean) As String
        Dim sSql As String
        sSql = String.Empty
        Dim sCompra As String = String.Empty
        Try
            ' Lists up to five 'R' movements of @CODPRODUTO in store @CODLOJA, newest invoice
            ' first. QTD_EMBALAGEM and QTA_EMBALAGEM default to 1, which keeps them usable as
            ' divisors.
            If bCurva Then
                sCompra = " SELECT " & vbNewLine &
                          " TOP 5 " & vbNewLine &
                          " TB_NOTA.NRO_NOTA, " & vbNewLine &
                          " TB_FABRICANTE.DSC_FANTASIA, " & vbNewLine &
                          " ISNULL(IM.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine &
                          " IM.DTA_MOVIMENTACAO, " & vbNewLine &
                          " ISNULL(IM.VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine &
                          " ISNULL(IM.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbNewLine &
                         " ISNULL(IM.VLR_FCP,0) AS VLR_FCP, " & vbNewLine &
                         " ISNULL(IM.VLR_IPI,0) AS VLR_IPI, " & vbNewLine &
                         " ISNULL(IM.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbNewLine &
                         " ISNULL(IM.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, " & vbNewLine &
                         " ISNULL(PE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM " & vbNewLine
                ' TB_NOTA is joined on number, date, store and CNPJ, and the supplier comes from
                ' TB_NOTA.COD_RELACIONA. An item with no matching invoice keeps a NULL NRO_NOTA
                ' and DTA_HRA_NOTA.
                sCompra += " FROM TB_ITENS_MOVIMENTACAO IM (NOLOCK)" & vbNewLine &
                            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbNewLine &
                            " PE.COD_PRODUTO = IM.COD_PRODUTO AND" & vbNewLine &
                            " PE.COD_LOJA = IM.COD_LOJA" & vbNewLine &
                            " LEFT OUTER JOIN TB_NOTA (NOLOCK) ON " & vbNewLine &
                            " TB_NOTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbNewLine &
                            " TB_NOTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbNewLine &
                            " TB_NOTA.COD_LOJA = IM.COD_LOJA AND " & vbNewLine &
                            " TB_NOTA.NRO_CNPJ = IM.NRO_CGCPF " & vbNewLine &
                            " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON  " & vbNewLine &
                            " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA  " & vbNewLine &
                            " WHERE " & vbNewLine &
                            " IM.COD_LOJA = @CODLOJA AND " & vbNewLine &
                            " IM.FLG_MOVIMENTACAO = 'R' AND " & vbNewLine &
                            " IM.COD_PRODUTO = @CODPRODUTO " & vbNewLine &
                            " ORDER BY TB_NOTA.DTA_HRA_NOTA DESC" & vbNewLine
            Else
                ' The existence test looks for any invoice of @CODPRODUTO whose number differs
                ' from @NRONOTA. It filters on neither store nor flag. If such an invoice exists,
                ' the first block runs; otherwise the ELSE block runs. Either way exactly one
                ' SELECT executes, so the command returns a single result set.
                sCompra = "IF EXISTS(SELECT NRO_NOTA FROM TB_NOTA (NOLOCK) 
 						  LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON 
 						  IM.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND  
 						  IM.DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA AND 
 						  IM.COD_LOJA = TB_NOTA.COD_LOJA  
 						  WHERE  
 						  NRO_NOTA <> @NRONOTA AND COD_PRODUTO = @CODPRODUTO)  
 BEGIN 
 		SELECT 
 		TOP 1 
 		TB_NOTA.NRO_NOTA, 
 		TB_FABRICANTE.DSC_FANTASIA, 
 		TB_FABRICANTE.COD_FABRICANTE, 
 		IM.NRO_MOVIMENTACAO ,
       ISNULL(IM.VLR_ITEM,0) AS VLR_ITEM, 
       ISNULL(IM.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, 
       ISNULL(IM.VLR_FCP,0) AS VLR_FCP, 
       ISNULL(IM.VLR_IPI,0) AS VLR_IPI, 
       ISNULL(IM.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, 
       ISNULL(IM.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, 
       ISNULL(PE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM 
"
                ' The first block repeats the store and flag filters and excludes @NRONOTA. It
                ' then takes the newest remaining purchase.
                sCompra += " 		FROM TB_NOTA (NOLOCK) 
 		LEFT OUTER JOIN  TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON 
 		IM.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND  
 		IM.DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA AND 
 		IM.COD_LOJA = TB_NOTA.COD_LOJA 
		   LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON
		   PE.COD_PRODUTO = IM.COD_PRODUTO AND
	 	   PE.COD_LOJA = IM.COD_LOJA
 		LEFT OUTER JOIN  TB_FABRICANTE (NOLOCK) ON  
 		TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA 
 		WHERE 
 		IM.COD_PRODUTO = @CODPRODUTO AND 
 		IM.COD_LOJA = @CODLOJA AND 
 		IM.FLG_MOVIMENTACAO = @FLGMOVIMENTACAO AND  
 		TB_NOTA.NRO_NOTA <> @NRONOTA 
 		ORDER BY TB_NOTA.DTA_HRA_NOTA DESC  
 END 
 ELSE 
 BEGIN 
 		SELECT 
 		TOP 1 
 		TB_NOTA.NRO_NOTA, 
 		TB_FABRICANTE.DSC_FANTASIA, 
 		TB_FABRICANTE.COD_FABRICANTE, 
 		IM.NRO_MOVIMENTACAO ,
       ISNULL(IM.VLR_ITEM,0) AS VLR_ITEM, 
       ISNULL(IM.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, 
       ISNULL(IM.VLR_FCP,0) AS VLR_FCP, 
       ISNULL(IM.VLR_IPI,0) AS VLR_IPI, 
       ISNULL(IM.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, 
       ISNULL(IM.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, 
       ISNULL(PE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM 
"
                ' The fallback drops the @NRONOTA exclusion. For example, when the only purchase
                ' of the product is @NRONOTA itself, that invoice is returned.
                sCompra += " 		FROM TB_NOTA (NOLOCK) 
 		LEFT OUTER JOIN  TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON 
 		IM.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND  
 		IM.DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA AND 
 		IM.COD_LOJA = TB_NOTA.COD_LOJA 
		   LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON
		   PE.COD_PRODUTO = IM.COD_PRODUTO AND
		   PE.COD_LOJA = IM.COD_LOJA
 		LEFT OUTER JOIN  TB_FABRICANTE (NOLOCK) ON  
 		TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA 
 		WHERE 
 		IM.COD_PRODUTO = @CODPRODUTO AND 
 		IM.COD_LOJA = @CODLOJA AND 
 		IM.FLG_MOVIMENTACAO = @FLGMOVIMENTACAO  
 		ORDER BY TB_NOTA.DTA_HRA_NOTA DESC  
 END
"
            End If
            ' sCompra is copied into sSql only after it is fully built, so an exception while
            ' building leaves the caller with String.Empty.
            sSql = sCompra

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function


    ''' <summary>
    ''' Updates a CFOP row by its IDE_CFOP identifier, so COD_CFOP itself can be changed. The
    ''' last-change date is set by the server clock through GETDATE().
    ''' </summary>
    Public Shared Function UpdateCfop() As String
        Dim sSql As String
        sSql = String.Empty
        Try


            ' The caller must bind @CODCFOP, @DSCCFOP, @TIPCFOP, @FLAGCFOP and @IDECFOP. If
            ' IDE_CFOP matches no row, nothing changes and no error is raised.
            sSql = " UPDATE TB_CFOP SET " & vbNewLine &
                   " COD_CFOP = @CODCFOP, " & vbNewLine &
                   " DSC_CFOP = @DSCCFOP, " & vbNewLine &
                   " TIP_CFOP = @TIPCFOP, " & vbNewLine &
                   " FLAG_CFOP = @FLAGCFOP, " & vbNewLine &
                   " DTA_ULT_ALTERACAO =  GETDATE()" & vbNewLine &
                   " WHERE " & vbNewLine &
                   " IDE_CFOP = @IDECFOP "

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Writes one configuration value by inserting it or replacing it. The same parameters are used
    ''' by both the existence test and the write, so the caller binds each one once.
    ''' </summary>
    Public Shared Function UpdateConfiguracao() As String
        Dim sSql As String
        sSql = String.Empty
        Try
            ' The key is the combination of store, section, key, type and terminal. When a row
            ' with all five values exists, its value, user and date are overwritten. Otherwise a
            ' new row is inserted. Because the test and the write are separate statements, two
            ' concurrent calls with the same key can both take the INSERT path.
            sSql = " IF EXISTS(SELECT DSC_CHAVE FROM TB_CONFIGURACAO 
 WHERE 
 COD_LOJA = @CODLOJA AND 
 DSC_SECAO=@DSCSECAO AND 
 DSC_CHAVE=@DSCCHAVE AND 
 FLG_TIPO=@FLGTIPO AND 
 COD_TERMINAL=@CODTERMINAL) 
 BEGIN 
     UPDATE TB_CONFIGURACAO SET 
        DSC_VALOR = @DSCVALOR, 
        COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA, 
        DTA_ULT_ALTERACAO = GETDATE() 
     WHERE COD_LOJA = @CODLOJA AND DSC_SECAO=@DSCSECAO AND DSC_CHAVE=@DSCCHAVE 
         AND FLG_TIPO=@FLGTIPO AND COD_TERMINAL=@CODTERMINAL 
 END 
 ELSE 
 BEGIN
     INSERT INTO TB_CONFIGURACAO
        (COD_LOJA,
         DSC_SECAO,
         DSC_CHAVE,
         FLG_TIPO,
         DSC_VALOR,
         DTA_ULT_ALTERACAO,
         COD_USUARIO_SISTEMA,
         COD_TERMINAL)
     VALUES
        (@CODLOJA,
         @DSCSECAO,
         @DSCCHAVE,
         @FLGTIPO,
         @DSCVALOR,
         GETDATE(),
         @CODUSUARIOSISTEMA,
         @CODTERMINAL)
 END
"

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function


End Class
