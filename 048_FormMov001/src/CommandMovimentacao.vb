' Builds the text of SQL Server commands for invoice stock movements and their lookup tables
' (classification, COFINS, manufacturers, clients, per-product tax data, stock status); no method
' here opens a connection or runs anything. Callers take each returned string and run it
' themselves. DevolMov and FabNota use named @ parameters, which the caller must bind. Every other
' method writes its values straight into the text: strings go through SqlTexto inside single
' quotes, and decimals have their comma replaced by a dot. Methods wrapped in Try return
' String.Empty on any exception, so callers should treat an empty string as "no command".
Imports System.Data.SqlClient

Partial Public Class CommandMovimentacao

    ''' <summary>
    ''' A single instance created when the class is first used and shared by every caller, since the
    ''' field is Shared.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data

    ''' <summary>
    ''' Prepares a value for use inside a '...' SQL literal by doubling each single quote, so that a
    ''' quote in the data does not end the literal early. For example, D'AGUA becomes D''AGUA. Only
    ''' quotes are touched, so LIKE wildcards such as % and _ pass through unchanged.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String

        ' Replace on Nothing would throw, so Nothing is returned as is. When VB's & operator
        ' concatenates Nothing, it treats it as an empty string, so the caller's text ends up with
        ' an empty '' literal.
        If sValor Is Nothing Then
            SqlTexto = sValor
        Else
            SqlTexto = sValor.Replace("'", "''")
        End If

    End Function

#Region "command"

    Shared Function DevolMov() As String

        Try

            ' The ISNULL defaults mean that callers get 'UN' for a missing unit, 'N' for a missing
            ' control flag, '19000101' for missing dates, 1 for missing packaging quantity and 0
            ' for missing amounts, instead of NULL. Items join to the invoice on number, store and
            ' the exact invoice date-time, so an item whose DTA_MOVIMENTACAO differs even slightly
            ' from DTA_HRA_NOTA is not matched. The final filter on
            ' TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO rejects rows where no item matched, because
            ' those rows carry NULL there. As a result, only invoices with at least one item
            ' holding the given flag return rows.
            DevolMov = " SELECT " & vbNewLine & _
              " TB_NOTA.NRO_NOTA, " & vbNewLine & _
              " TB_NOTA.IDE_PEDIDO, " & vbNewLine & _
              " TB_NOTA.UF_NOTA, " & vbNewLine & _
              " TB_NOTA.NRO_CFOP, " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.COD_SITUACAO, " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine & _
              " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_CONTROLE,'N') AS FLG_CONTROLE, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.NRO_LOTE,'') AS NRO_LOTE, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.DTA_FABRICACAO,'19000101') AS DTA_FABRICACAO, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.DTA_VENCIMENTO,'19000101') AS DTA_VENCIMENTO, " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.FLG_KIT, " & vbNewLine & _
              " TB_NOTA.DTA_HRA_NOTA, " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.COD_TRIBUTACAO, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_IPI,0) AS VLR_IPI, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_PRODUTO, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL,0) AS VLR_DESC, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE,0) AS VLR_BASE, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA, " & vbNewLine & _
              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASEST,0) AS VLR_BASEST, " & vbNewLine & _
              " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbNewLine & _
              " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbNewLine & _
              " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & vbNewLine & _
              " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & vbNewLine & _
              " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbNewLine & _
              " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbNewLine & _
              " TB_SITUACAO.DSC_SITUACAO, " & vbNewLine & _
              " TB_FABRICANTE.COD_FABRICANTE, " & vbNewLine & _
              " TB_FABRICANTE.DSC_FANTASIA " & vbNewLine & _
              " FROM  TB_NOTA " & vbNewLine & _
              " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine & _
              " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & vbNewLine & _
              " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA  AND " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_NOTA.COD_LOJA  AND " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO= TB_NOTA.DTA_HRA_NOTA  " & vbNewLine & _
              " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbNewLine & _
              " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbNewLine & _
              " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbNewLine & _
              " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbNewLine & _
              " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbNewLine & _
              " LEFT OUTER JOIN TB_CLASSIFICACAO ON " & vbNewLine & _
              " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbNewLine & _
              " LEFT OUTER JOIN TB_SITUACAO ON " & vbNewLine & _
              " TB_SITUACAO.COD_SITUACAO = TB_ITENS_MOVIMENTACAO.COD_SITUACAO " & vbNewLine & _
              " WHERE " & vbNewLine & _
              " TB_NOTA.NRO_NOTA = @NRONOTA AND " & vbNewLine & _
              " TB_NOTA.COD_LOJA = @CODLOJA AND " & vbNewLine & _
              " TB_NOTA.DTA_HRA_NOTA = @DTAHRANOTA AND " & vbNewLine & _
              " TB_NOTA.FLAG_SITUACAO = @FLAGSITUACAO AND " & vbNewLine & _
              " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = @FLGMOVIMENTACAO "

        Catch ex As Exception
            ' The text is built from constants only, so this branch is reached only if the
            ' concatenation itself fails.
            DevolMov = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds one INSERT into TB_ITENS_MOVIMENTACAO with every value written into the text. The
    ''' column list and the VALUES list must stay in the same order; adding or moving a column means
    ''' changing both at the same position. Each decimal is formatted with the current culture and
    ''' then has its comma replaced by a dot. For example, under a culture that prints 1234.5 as
    ''' "1234,5", the text becomes 1234.5. The default Decimal format has no group separators, so
    ''' only the decimal comma is affected.
    ''' </summary>
    Shared Function InserirMov(ByVal sNroCnpj As String, _
                               ByVal sNroMov As String, _
                               ByVal sCfop As String, _
                               ByVal sCodProd As String, _
                               ByVal dQtdPedido As Decimal, _
                               ByVal dVlrItem As Decimal, _
                               ByVal dVlrDescTotal As Decimal, _
                               ByVal dVlrBase As Decimal, _
                               ByVal dVlrSubstituicao As Decimal, _
                               ByVal dVlrIpi As Decimal, _
                               ByVal dPerTrib As Decimal, _
                               ByVal sCodTrib As String, _
                               ByVal sDscProduto As String, _
                               ByVal sCodUni As String, _
                               ByVal sCodSit As String, _
                               ByVal dVlrLiquido As Decimal, _
                               ByVal dVlrIcms As Decimal, _
                               ByVal sCodLoja As String, _
                               ByVal sDtMov As String, _
                               ByVal sFlgMov As String, _
                               ByVal iIdeSeq As Integer, _
                               ByVal dQtdEst As Decimal, _
                               ByVal sFlgOper As String, _
                               ByVal dPmu As Decimal, _
                               ByVal sFlgPrimeiro As String, _
                               ByVal sControle As String, _
                               ByVal sLote As String, _
                               ByVal dVlrCompra As Decimal, _
                               ByVal dPerSit As Decimal, _
                               ByVal sDscClassif As String, _
                               ByVal sCodMVA As String, _
                               ByVal sCodCofins As String, _
                               ByVal sFlgCofins As String, _
                               ByVal sCodPis As String, _
                               ByVal sFlgPis As String, _
                               ByVal dQtdEmb As Decimal, _
                               ByVal dVlrDespesas As Decimal, _
                               ByVal dVlrBaseSt As Decimal, _
                               ByVal dVlrBaseRet As Decimal, _
                               ByVal sDtFab As String, _
                               ByVal sDtVenc As String) As String

        ' If sFlgOper is Nothing, ToUpper below throws. The Catch then turns the whole command
        ' into String.Empty.
        Try

            ' iIdeSeq is an Integer and is written without quotes or a culture replace, since
            ' integers print without a decimal separator.
            InserirMov = " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbNewLine & _
                                  " VLR_COMPRA, " & vbNewLine & _
                                  " NRO_LOTE, " & vbNewLine & _
                                  " NRO_CGCPF, " & vbNewLine & _
                                  " NRO_MOVIMENTACAO, " & vbNewLine & _
                                  " NRO_CFOP, " & vbNewLine & _
                                  " COD_PRODUTO, " & vbNewLine & _
                                  " QTD_PEDIDO, " & vbNewLine & _
                                  " VLR_ITEM, " & vbNewLine & _
                                  " VLR_DESC_TOTAL, " & vbNewLine & _
                                  " VLR_BASE, " & vbNewLine & _
                                  " VLR_SUBSTITUICAO, " & vbNewLine & _
                                  " VLR_IPI, " & vbNewLine & _
                                  " PER_TRIBUTACAO, " & vbNewLine & _
                                  " COD_TRIBUTACAO, " & vbNewLine & _
                                  " DSC_PRODUTO, " & vbNewLine & _
                                  " COD_UNIDADE, " & vbNewLine & _
                                  " COD_SITUACAO, " & vbNewLine & _
                                  " VLR_LIQUIDO, " & vbNewLine & _
                                  " VLR_ICMS, " & vbNewLine & _
                                  " COD_LOJA, " & vbNewLine & _
                                  " DTA_MOVIMENTACAO, " & vbNewLine & _
                                  " FLG_MOVIMENTACAO, " & vbNewLine & _
                                  " IDE_SEQFIS, " & vbNewLine & _
                                  " QTD_ESTOQUE, " & vbNewLine & _
                                  " QTD_ESTOQUE_ANTERIOR, " & vbNewLine & _
                                  " FLG_OPERACAO, " & vbNewLine & _
                                  " VLR_PMU, " & vbNewLine & _
                                  " DTA_ULT_ALTERACAO, " & vbNewLine & _
                                  " FLG_PRIMEIRO, " & vbNewLine & _
                                  " FLG_CONTROLE, " & vbNewLine & _
                                  " PER_SITUACAO, " & vbNewLine & _
                                  " DSC_CLASSIFICACAO, " & vbNewLine & _
                                  " COD_MVA, " & vbNewLine & _
                                  " COD_COFINS, " & vbNewLine & _
                                  " FLG_COFINS, " & vbNewLine & _
                                  " COD_PIS, " & vbNewLine & _
                                  " FLG_PIS, " & vbNewLine & _
                                  " QTD_EMBALAGEM, " & vbNewLine & _
                                  " VLR_DESPESAS, " & vbNewLine & _
                                  " VLR_BASE_RETIDA, " & vbNewLine & _
                                  " VLR_BASEST, " & vbNewLine & _
                                  " DTA_FABRICACAO, " & vbNewLine & _
                                  " DTA_VENCIMENTO) " & vbNewLine & _
                                  " VALUES ( " & vbNewLine & _
                                    "" & dVlrCompra.ToString.Replace(",", ".") & "," & vbNewLine & _
                                    "'" & SqlTexto(sLote) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sNroCnpj) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sNroMov) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sCfop) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sCodProd) & "', " & vbNewLine & _
                                    "" & dQtdPedido.ToString.Replace(",", ".") & "," & vbNewLine & _
                                    "" & dVlrItem.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "" & dVlrDescTotal.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "" & dVlrBase.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "" & dVlrSubstituicao.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "" & dVlrIpi.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "" & dPerTrib.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "'" & SqlTexto(sCodTrib) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sDscProduto) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sCodUni) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sCodSit) & "', " & vbNewLine & _
                                    "" & dVlrLiquido.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "" & dVlrIcms.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                    "'" & SqlTexto(sCodLoja) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sDtMov) & "', " & vbNewLine & _
                                    "'" & SqlTexto(sFlgMov) & "', " & vbNewLine & _
                                    "" & iIdeSeq & ", "

            ' Chooses how the new stock quantity is written, using a case-insensitive comparison.
            ' For "A", the ordered quantity is the new stock value. For "E", the quantity is added
            ' to the store's current stock. For any other flag, it is subtracted. For example,
            ' with stock 10 and quantity 3, "A" gives 3, "E" gives 13 and "S" gives 7.
            If sFlgOper.ToUpper = "A" Then
                InserirMov = InserirMov & "" & dQtdPedido.ToString.Replace(",", ".") & ", "
            ElseIf sFlgOper.ToUpper = "E" Then
                ' The subquery reads stock when the INSERT runs, not when the text is built. If
                ' the product has no stock row in that store, the subquery yields NULL and NULL +
                ' quantity is NULL. If it matched more than one row, SQL Server would raise an
                ' error, because a subquery used as a value must return at most one row.
                InserirMov = InserirMov & "(SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND COD_PRODUTO = '" & SqlTexto(sCodProd) & "') + " & dQtdPedido.ToString.Replace(",", ".") & ", "
            Else
                InserirMov = InserirMov & "(SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND COD_PRODUTO = '" & SqlTexto(sCodProd) & "') - " & dQtdPedido.ToString.Replace(",", ".") & ", "
            End If

            ' The stock before the movement comes from the same subquery. This INSERT does not
            ' change TB_PRODUTO_ESTOQUE, so both readings see the same value; updating the stock
            ' itself is not part of this command.
            InserirMov = InserirMov & "(SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND COD_PRODUTO = '" & SqlTexto(sCodProd) & "'), " & vbNewLine
            ' The last-change date comes from the server's GETDATE(), not from the client. The
            ' method's parameters list dVlrBaseSt before dVlrBaseRet, but the values here follow
            ' the column order, VLR_BASE_RETIDA then VLR_BASEST. VLR_PMU is written inside quotes,
            ' so the server converts it from text.
            InserirMov = InserirMov & "'" & SqlTexto(sFlgOper) & "', " & vbNewLine & _
                                 "'" & dPmu.ToString.Replace(",", ".") & "', " & vbNewLine & _
                                 "GETDATE(), " & vbNewLine & _
                                 "'" & SqlTexto(sFlgPrimeiro) & "', " & vbNewLine & _
                                 "'" & SqlTexto(sControle) & "', " & vbNewLine & _
                                 "" & dPerSit.ToString.Replace(",", ".") & "," & vbNewLine & _
                                 "'" & SqlTexto(sDscClassif) & "', " & vbNewLine & _
                                 "'" & SqlTexto(sCodMVA) & "'," & vbNewLine & _
                                 "'" & SqlTexto(sCodCofins) & "'," & vbNewLine & _
                                 "'" & SqlTexto(sFlgCofins) & "'," & vbNewLine & _
                                 "'" & SqlTexto(sCodPis) & "'," & vbNewLine & _
                                 "'" & SqlTexto(sFlgPis) & "'," & vbNewLine & _
                                 "" & dQtdEmb.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                 "" & dVlrDespesas.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                 "" & dVlrBaseRet.ToString.Replace(",", ".") & "," & vbNewLine & _
                                 "" & dVlrBaseSt.ToString.Replace(",", ".") & ", " & vbNewLine & _
                                 "'" & SqlTexto(sDtFab) & "'," & vbNewLine & _
                                 "'" & SqlTexto(sDtVenc) & "' )"

        Catch ex As Exception
            ' Any failure while building the text, such as a Nothing operation flag, yields an
            ' empty string instead of a partial command.
            InserirMov = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds a DELETE on TB_MOVIMENTACAO, not on the items table, filtered by date, store and
    ''' movement number all at once. Each filter is an exact text literal, so a Nothing argument
    ''' becomes '' and matches only rows holding an empty value.
    ''' </summary>
    Shared Function DelMovimentacao(ByVal sNroMov As String, _
                                    ByVal sCodLoja As String, _
                                    ByVal sDtMov As String) As String

        Try

            DelMovimentacao = " DELETE TB_MOVIMENTACAO " & vbNewLine & _
                              " WHERE " & vbNewLine & _
                              " DTA_MOVIMENTACAO = '" & SqlTexto(sDtMov) & "' AND " & vbNewLine & _
                              " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine & _
                              " NRO_MOVIMENTACAO = '" & SqlTexto(sNroMov) & "'"

        Catch ex As Exception
            DelMovimentacao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Looks up a classification code by exact description. NOLOCK reads without taking shared
    ''' locks, so the query can see rows from transactions that have not yet committed.
    ''' </summary>
    Shared Function Classificacao(ByVal sDscClassificacao As String) As String

        Try

            Classificacao = " SELECT " & _
                            " COD_CLASSIFICACAO " & _
                            " FROM TB_CLASSIFICACAO (NOLOCK) " & _
                            " WHERE " & _
                            " DSC_CLASSIFICACAO = '" & SqlTexto(sDscClassificacao) & "'"

        Catch ex As Exception
            Classificacao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Inserts a classification with the code and description exactly as given. Nothing here
    ''' generates the code or checks it against existing rows; the last-change date comes from
    ''' GETDATE() on the server.
    ''' </summary>
    Shared Function InsertClassificacao(ByVal sCodClas As String, _
                                        ByVal sDscClas As String) As String

        Try

            InsertClassificacao = " INSERT INTO TB_CLASSIFICACAO ( " & _
                                  "COD_CLASSIFICACAO, " & _
                                  " DSC_CLASSIFICACAO, " & _
                                  " DTA_ULT_ALTERACAO) " & _
                                  " VALUES (  " & _
                                  "'" & SqlTexto(sCodClas) & "', " & _
                                  " '" & SqlTexto(sDscClas) & "', GETDATE())"

        Catch ex As Exception
            InsertClassificacao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Checks for a COFINS row by code and flag only, without regard to UF. Unlike most methods
    ''' here, it has no Try block, so any exception reaches the caller.
    ''' </summary>
    Shared Function Cofins(ByVal sCodCofins As String, _
                           ByVal sFlg As String) As String

        Cofins = " SELECT " & _
                 " COD_COFINS " & _
                 " FROM TB_COFINS " & _
                 " WHERE " & _
                 " COD_COFINS = '" & SqlTexto(sCodCofins) & "' AND " & _
                 " FLAG_COFINS = '" & SqlTexto(sFlg) & "' " & vbNewLine

    End Function

    ''' <summary>
    ''' Same lookup as the two-argument overload, with an added exact match on UF.
    ''' </summary>
    Shared Function Cofins(ByVal sCodCofins As String, _
                           ByVal sFlg As String, _
                           ByVal sUf As String) As String

        Cofins = " SELECT " & _
                 " COD_COFINS " & _
                 " FROM TB_COFINS " & _
                 " WHERE " & _
                 " COD_COFINS = '" & SqlTexto(sCodCofins) & "' AND " & _
                 " FLAG_COFINS = '" & SqlTexto(sFlg) & "' AND " & _
                 " UF = '" & SqlTexto(sUf) & "' " & vbNewLine

    End Function

    ''' <summary>
    ''' Inserts a COFINS row without a UF column, leaving UF to whatever the table supplies. The
    ''' percentage uses the same comma-to-dot formatting, so 7,6 under a comma culture is written as
    ''' 7.6.
    ''' </summary>
    Shared Function InsertCofins(ByVal sCodCofins As String, _
                                 ByVal dCofins As Decimal, _
                                 ByVal sFlg As String) As String

        InsertCofins = " INSERT INTO TB_COFINS( " & _
                       " COD_COFINS, " & _
                       " PER_COFINS, " & _
                       " FLAG_COFINS, " & _
                       " DTA_ULT_ALTERACAO) " & _
                       " VALUES ( " & _
                       " '" & SqlTexto(sCodCofins) & "', " & _
                       " " & dCofins.ToString.Replace(",", ".") & ", " & _
                       " '" & SqlTexto(sFlg) & "',GETDATE())"

    End Function

    ''' <summary>
    ''' Four-argument form that also stores UF, so the row matches the three-argument Cofins lookup
    ''' for that same UF.
    ''' </summary>
    Shared Function InsertCofins(ByVal sCodCofins As String, _
                                 ByVal dCofins As Decimal, _
                                 ByVal sFlg As String, _
                                 ByVal sUf As String) As String

        InsertCofins = " INSERT INTO TB_COFINS( " & _
                       " COD_COFINS, " & _
                       " PER_COFINS, " & _
                       " FLAG_COFINS, " & _
                       " DTA_ULT_ALTERACAO, " & _
                       " UF) " & _
                       " VALUES ( " & _
                       " '" & SqlTexto(sCodCofins) & "', " & _
                       " " & dCofins.ToString.Replace(",", ".") & ", " & _
                       " '" & SqlTexto(sFlg) & "',GETDATE(), '" & SqlTexto(sUf) & "')"

    End Function

    ''' <summary>
    ''' Builds a search over active manufacturers. Whether the input is treated as a code or as a
    ''' name is decided by Auxiliares.Publicas.objAUX.TestNumero, and if that helper throws, the
    ''' Catch returns String.Empty.
    ''' </summary>
    Shared Function Fornecedor(ByVal sDescricao As String) As String

        Try

            Fornecedor = " SELECT " & vbNewLine & _
                         " COD_FABRICANTE, " & vbNewLine & _
                         " COD_INTERNO, " & vbNewLine & _
                         " DSC_BAIRRO, " & vbNewLine & _
                         " DSC_ESPECIALISTA, " & vbNewLine & _
                         " DSC_ENDERECO, " & vbNewLine & _
                         " DSC_FANTASIA, " & vbNewLine & _
                         " DSC_MUNICIPIO, " & vbNewLine & _
                         " DSC_RAZAO, " & vbNewLine & _
                         " COD_ORGAO, " & vbNewLine & _
                         " COD_ORGAOUF, " & vbNewLine & _
                         " NRO_CEP, " & vbNewLine & _
                         " CNPJCPF, " & vbNewLine & _
                         " INSCRICAO_ESTADUAL, " & vbNewLine & _
                         " DTA_VALIDADE, " & vbNewLine & _
                         " DDD_FAX, " & vbNewLine & _
                         " NRO_FAX, " & vbNewLine & _
                         " DDD_TELEFONE, " & vbNewLine & _
                         " NRO_TELEFONE, " & vbNewLine & _
                         " STATUS_FABRICANTE, " & vbNewLine & _
                         " COD_TIPO_FABRICANTE, " & vbNewLine & _
                         " FLAG_PRECO, " & vbNewLine & _
                         " FLAG_PEDIDO, " & vbNewLine & _
                         " FLAG_CONSIGNADO, " & vbNewLine & _
                         " FLAG_NOTA, " & vbNewLine & _
                         " FLAG_SISTEMA_PRECO, " & vbNewLine & _
                         " FLAG_SISTEMA_PEDIDO, " & vbNewLine & _
                         " FLAG_SISTEMA_NOTA, " & vbNewLine & _
                         " DSC_PRECO, " & vbNewLine & _
                         " DSC_PEDIDO_ENVIAR, " & vbNewLine & _
                         " DSC_PEDIDO_RECEBER, " & vbNewLine & _
                         " DSC_NOTA, " & vbNewLine & _
                         " DDD_CELULAR, " & vbNewLine & _
                         " NRO_CELULAR, " & vbNewLine & _
                         " NRO_AGENCIA, " & vbNewLine & _
                         " NRO_CONTA, " & vbNewLine & _
                         " DSC_EMAIL, " & vbNewLine & _
                         " DSC_SITE, " & vbNewLine & _
                         " UF, " & vbNewLine & _
                         " NRO_BANCO, " & vbNewLine & _
                         " DTA_ULT_ALTERACAO, " & vbNewLine & _
                         " FLAG_CADASTRO, " & vbNewLine & _
                         " DSC_PEDIDO_PROGRAMA, " & vbNewLine & _
                         " FLAG_ESTOQUE " & vbNewLine & _
                         " FROM TB_FABRICANTE " & vbNewLine

            ' Text the helper accepts as a number is matched exactly against COD_FABRICANTE after
            ' trimming, so " 123 " searches for '123'. Any other text becomes a prefix search on
            ' the trade name, so "DROG" becomes LIKE 'DROG%'. Because SqlTexto leaves % and _
            ' alone, any such characters typed by the user act as wildcards.
            If Auxiliares.Publicas.objAUX.TestNumero(sDescricao) Then
                Fornecedor = Fornecedor & " WHERE " & vbNewLine & _
                                      " COD_FABRICANTE = '" & SqlTexto(Trim(sDescricao)) & "' AND " & vbNewLine & _
                                      " STATUS_FABRICANTE = 'A' " & vbNewLine
            Else
                Fornecedor = Fornecedor & " WHERE " & vbNewLine & _
                                      " DSC_FANTASIA LIKE '" & SqlTexto(Trim(sDescricao)) & "%' AND " & vbNewLine & _
                                      " STATUS_FABRICANTE = 'A' " & vbNewLine
            End If

            ' The sort is added after either branch, so both the code search and the name search
            ' return rows ordered by trade name.
            Fornecedor = Fornecedor & " ORDER BY DSC_FANTASIA "

        Catch ex As Exception
            Fornecedor = String.Empty
        End Try

    End Function

    Shared Function FabNota() As String

        Try

            FabNota = " SELECT " & vbNewLine & _
                      " TB_NOTA.NRO_NOTA, " & vbNewLine & _
                      " TB_NOTA.DTA_HRA_NOTA, " & vbNewLine & _
                      " TB_NOTA.IDE_PEDIDO, " & vbNewLine & _
                      " TB_FABRICANTE.COD_FABRICANTE, " & vbNewLine & _
                      " TB_FABRICANTE.DSC_BAIRRO, " & vbNewLine & _
                      " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & vbNewLine & _
                      " TB_FABRICANTE.DSC_ENDERECO, " & vbNewLine & _
                      " TB_FABRICANTE.DSC_RAZAO, " & vbNewLine & _
                      " TB_FABRICANTE.DSC_MUNICIPIO, " & vbNewLine & _
                      " TB_FABRICANTE.NRO_CEP, " & vbNewLine & _
                      " TB_FABRICANTE.CNPJCPF, " & vbNewLine & _
                      " TB_FABRICANTE.DDD_TELEFONE, " & vbNewLine & _
                      " TB_FABRICANTE.NRO_TELEFONE, " & vbNewLine & _
                      " TB_FABRICANTE.UF " & vbNewLine & _
                      " FROM TB_NOTA " & vbNewLine & _
                      " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine & _
                      " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & vbNewLine & _
                      " WHERE " & vbNewLine & _
                      " TB_NOTA.IDE_PEDIDO = @IDEPEDIDO AND " & vbNewLine & _
                      " TB_NOTA.COD_LOJA = @CODLOJA "

        Catch ex As Exception
            FabNota = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' The function has no As clause, so its declared return type is Object even though it always
    ''' assigns a String. Like Fornecedor, it uses TestNumero to choose an exact COD_CLIENTE match
    ''' or a NOME_FANTASIA prefix match, and both branches keep only clients with STATUS_CLIENTE =
    ''' 'A'.
    ''' </summary>
    Shared Function Cliente(ByVal sDescricao As String)

        Try

            Cliente = " SELECT " & vbNewLine & _
                      " TB_CLIENTE.COD_CLIENTE, " & vbNewLine & _
                      " TB_CLIENTE.COD_LOJA, " & vbNewLine & _
                      " TB_CLIENTE.RAZAO_SOCIAL, " & vbNewLine & _
                      " TB_CLIENTE.CNPJ_CPF, " & vbNewLine & _
                      " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine & _
                      " TB_CLIENTE.NRO_CEP, " & vbNewLine & _
                      " TB_CLIENTE.NOME_LOGRADOURO, " & vbNewLine & _
                      " TB_CLIENTE.NRO_IMOVEL, " & vbNewLine & _
                      " TB_CLIENTE.COMPLEMENTO, " & vbNewLine & _
                      " TB_CLIENTE.BAIRRO, " & vbNewLine & _
                      " TB_CLIENTE.MUNICIPIO, " & vbNewLine & _
                      " TB_CLIENTE.UF, " & vbNewLine & _
                      " TB_CLIENTE.PAIS, " & vbNewLine & _
                      " TB_CLIENTE.DTA_INCLUSAO, " & vbNewLine & _
                      " TB_CLIENTE.INSC_ESTADUAL, " & vbNewLine & _
                      " TB_CLIENTE.COD_TIPO_DOCUMENTO, " & vbNewLine & _
                      " TB_CLIENTE.NRO_DOCUMENTO, " & vbNewLine & _
                      " TB_CLIENTE.COD_GRUPO, " & vbNewLine & _
                      " TB_CLIENTE.COD_SETOR, " & vbNewLine & _
                      " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbNewLine & _
                      " TB_CLIENTE.STATUS_CLIENTE, " & vbNewLine & _
                      " TB_CLIENTE.DTA_VENCIMENTO, " & vbNewLine & _
                      " TB_CLIENTE.DIAS_CARENCIA, " & vbNewLine & _
                      " TB_CLIENTE.PERCT_FATURA, " & vbNewLine & _
                      " TB_CLIENTE.DESCONTO, " & vbNewLine & _
                      " TB_CLIENTE.COD_TIPO_DESCONTO, " & vbNewLine & _
                      " TB_CLIENTE.COD_LIMITADOR_DESCONTO, " & vbNewLine & _
                      " TB_CLIENTE.COD_PROMOCAO, " & vbNewLine & _
                      " TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO, " & vbNewLine & _
                      " TB_CLIENTE.JUROS_DIA, " & vbNewLine & _
                      " TB_CLIENTE.ENCARGOS, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbNewLine & _
                      " TB_CLIENTE.VLR_LIMITE_CREDITO, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_VALOR_CORRIGIDO, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_DEBITO_CUPOM, " & vbNewLine & _
                      " TB_CLIENTE.DIAS_BACKUP, " & vbNewLine & _
                      " TB_CLIENTE.COD_RESPONSAVEL, " & vbNewLine & _
                      " TB_CLIENTE.COMISSAO_VENDA, " & vbNewLine & _
                      " TB_CLIENTE.COMISSAO_ENTREGA, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO, " & vbNewLine & _
                      " TB_CLIENTE.SENHA, " & vbNewLine & _
                      " TB_CLIENTE.NRO_FONE, " & vbNewLine & _
                      " TB_CLIENTE.NRO_FAX, " & vbNewLine & _
                      " TB_CLIENTE.NRO_CELULAR, " & vbNewLine & _
                      " TB_CLIENTE.NRO_DDD, " & vbNewLine & _
                      " TB_CLIENTE.DTA_NASCIMENTO, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_FIXA_PROMOCAO, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_MILHAGEM, " & vbNewLine & _
                      " TB_CLIENTE.COD_USER, " & vbNewLine & _
                      " TB_CLIENTE.DTA_ALTERACAO, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_SEXO, " & vbNewLine & _
                      " TB_CLIENTE.FLAG_GERA_COD_DEPENDENTE, " & vbNewLine & _
                      " TB_CLIENTE.COD_EXTERNO, " & vbNewLine & _
                      " TB_CLIENTE.FLG_PBM, " & vbNewLine & _
                      " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine & _
                      " TB_CLIENTE.COD_SUFRAMA " & vbNewLine & _
                      " FROM TB_CLIENTE " & vbNewLine & _
                      " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine & _
                      " TB_TIPO_CLIENTE.COD_TIPO_CLIENTE = TB_CLIENTE.COD_TIPO_CLIENTE "

            ' For example, "42" searches COD_CLIENTE = '42', while "SILVA" searches NOME_FANTASIA
            ' LIKE 'SILVA%'. In both cases the input is trimmed first.
            If Auxiliares.Publicas.objAUX.TestNumero(sDescricao) Then
                Cliente = Cliente & _
                                       " WHERE " & vbNewLine & _
                                       " TB_CLIENTE.COD_CLIENTE = '" & SqlTexto(Trim(sDescricao)) & "' AND " & vbNewLine & _
                                       " TB_CLIENTE.STATUS_CLIENTE = 'A' " & vbNewLine
            Else
                Cliente = Cliente & _
                                      " WHERE " & vbNewLine & _
                                      " TB_CLIENTE.NOME_FANTASIA LIKE '" & SqlTexto(Trim(sDescricao)) & "%' AND " & vbNewLine & _
                                      " TB_CLIENTE.STATUS_CLIENTE = 'A' " & vbNewLine
            End If

            ' The ORDER BY is appended last so that it follows the WHERE clause from either
            ' branch.
            Cliente = Cliente & " ORDER BY TB_CLIENTE.NOME_FANTASIA "

        Catch ex As Exception
            Cliente = String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Builds a batch that sets the PIS and COFINS codes on a TB_DADOS_PRODUTOS row identified by
    ''' product, UF, operation flag and regime. If no such row exists, the batch does nothing; it
    ''' never inserts one. The function has no As clause, so it returns Object.
    ''' </summary>
    Shared Function DadosProduto(ByVal sCodProd As String, _
                                 ByVal sUf As String, _
                                 ByVal sFlg As String, _
                                 ByVal sRegime As String, _
                                 ByVal sCodPis As String, _
                                 ByVal sCodCofins As String)

        ' The ByVal parameter is replaced with a ready-made SQL fragment, either the bare keyword
        ' NULL or a quoted literal. That is why it is concatenated below without extra quotes. In
        ' VB, comparing Nothing to String.Empty is True, so a Nothing code also becomes NULL and
        ' clears the column.
        If sCodPis = String.Empty Then
            sCodPis = "NULL"
        Else
            sCodPis = "'" & SqlTexto(sCodPis) & "'"
        End If

        ' Same rule as for PIS, applied to the COFINS code: an empty or Nothing code clears the
        ' column, and any other value is stored quoted.
        If sCodCofins = String.Empty Then
            sCodCofins = "NULL"
        Else
            sCodCofins = "'" & SqlTexto(sCodCofins) & "'"
        End If

        ' The IF EXISTS test and the UPDATE's WHERE use the same four conditions. Changing the key
        ' in one place without the other would make the check and the update disagree.
        DadosProduto = " IF EXISTS(SELECT COD_PRODUTO FROM TB_DADOS_PRODUTOS " & vbNewLine & _
                       "							 WHERE  " & vbNewLine & _
                       "							 COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND  " & vbNewLine & _
                       "							 UF = '" & SqlTexto(sUf) & "' AND  " & vbNewLine & _
                       "							 FLG_OPERACAO = '" & SqlTexto(sFlg) & "' AND  " & vbNewLine & _
                       "							 COD_REGIME = '" & SqlTexto(sRegime) & "') " & vbNewLine & _
                       " BEGIN " & vbNewLine & _
                       "	UPDATE TB_DADOS_PRODUTOS SET  " & vbNewLine & _
                       "	      COD_PIS = " & sCodPis & " , " & vbNewLine & _
                       "	      COD_COFINS = " & sCodCofins & " " & vbNewLine & _
                       "	      WHERE " & vbNewLine & _
                       "	      COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbNewLine & _
                       "	      UF = '" & SqlTexto(sUf) & "' AND  " & vbNewLine & _
                       "	      FLG_OPERACAO = '" & SqlTexto(sFlg) & "' AND  " & vbNewLine & _
                       "	      COD_REGIME = '" & SqlTexto(sRegime) & "' " & vbNewLine & _
                       " END " & vbNewLine

    End Function

    ''' <summary>
    ''' Sets the product's COD_CLASSIFICACAO in TB_PRODUTOS to the given code, but only when that
    ''' product exists. An unknown product leaves the table unchanged without raising an error.
    ''' </summary>
    Shared Function AtuNcm(ByVal sCodProd As String, _
                           ByVal sCodNcm As String) As String

        AtuNcm = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTOS WHERE COD_PRODUTO = '" & SqlTexto(sCodProd) & "') " & vbNewLine & _
                 " BEGIN " & vbNewLine & _
                 "		UPDATE TB_PRODUTOS SET " & vbNewLine & _
                 "		COD_CLASSIFICACAO = '" & SqlTexto(sCodNcm) & "' " & vbNewLine & _
                 "		WHERE " & vbNewLine & _
                 "		COD_PRODUTO = '" & SqlTexto(sCodProd) & "' " & vbNewLine & _
                 " END " & vbNewLine

    End Function

    ''' <summary>
    ''' Marks the product as active ('A') in one store's stock row. If that product has no stock row
    ''' in that store, the UPDATE affects zero rows and nothing is created.
    ''' </summary>
    Shared Function AtivaProd(ByVal sCodProd As String, _
                              ByVal sCodLoja As String) As String

        AtivaProd = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                    " STATUS_PRODUTO = 'A' " & vbNewLine & _
                    " WHERE " & vbNewLine & _
                    " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbNewLine & _
                    " COD_LOJA = '" & SqlTexto(sCodLoja) & "'" & vbNewLine

    End Function

#End Region

End Class
