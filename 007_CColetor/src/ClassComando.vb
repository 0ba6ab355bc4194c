' Builds SQL Server command text as strings for the TB_INVENTARIO, TB_INVENTARIO_PRODUTO,
' TB_MOVIMENTACAO, TB_ITENS_MOVIMENTACAO and TB_PRODUTO_ESTOQUE tables, and for product lookups;
' no method here opens a connection or runs a command. Some values are left as @ parameters that
' the caller must bind under the exact names used, and others are concatenated straight into the
' text, so each caller must supply both correctly. Every method except SelectProdAlt builds its
' text inside Try and returns String.Empty if building throws, so an empty result must not be
' executed. The methods share no state and are linked only by the columns they read and write,
' most visibly the item status: SelectProdutosZerados reads only 'A' items, UpDateInvProduto sets
' items to 'F', and SelectProduto then skips 'F' items.
Imports Conexao
Public Class ClassComando

    Public Shared Function NroInventario() As String
        Try
            NroInventario = " SELECT" & vbCrLf & _
                            " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1)" & vbCrLf & _
                            " AS NRO_INVENTARIO" & vbCrLf & _
                            " FROM TB_INVENTARIO" & vbCrLf & _
                            " WHERE" & vbCrLf & _
                            " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            NroInventario = String.Empty
        End Try
    End Function

    Public Shared Function SelectInventario()
        Try
            SelectInventario = " SELECT NRO_INVENTARIO," & vbCrLf & _
                                " COD_LOJA," & vbCrLf & _
                                " STATUS_INVENTARIO," & vbCrLf & _
                                " TIP_INVENTARIO," & vbCrLf & _
                                " DTA_MOVIMENTACAO," & vbCrLf & _
                                " COD_USUARIO," & vbCrLf & _
                                " VLR_ESTOQUE," & vbCrLf & _
                                " VLR_INFORMADO," & vbCrLf & _
                                " DTA_ULT_ALTERACAO" & vbCrLf & _
                                " FROM TB_INVENTARIO" & vbCrLf & _
                                " WHERE NRO_INVENTARIO=@NROINVENTARIO" & vbCrLf & _
                                " AND COD_LOJA=@CODLOJA" & vbCrLf
        Catch ex As Exception
            SelectInventario = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Uses the same next-number pattern as NroInventario, but for
    ''' TB_MOVIMENTACAO.NRO_MOVIMENTACAO. Here the loja code is concatenated into the text between
    ''' single quotes instead of being bound as a parameter. Example: sCodLoja "01" gives WHERE
    ''' COD_LOJA = '01', and with existing numbers 1 to 7 the query returns 8. The pieces are joined
    ''' without line breaks, so the leading space in each literal is what keeps the tokens apart.
    ''' </summary>
    Public Shared Function SelectMaxMovimentacao(ByVal sCodLoja As String) As String
        Try
            SelectMaxMovimentacao = " SELECT " & _
                                    " ISNULL(MAX(CAST(NRO_MOVIMENTACAO AS INT)),0) + 1 AS NRO_MOVIMENTACAO " & _
                                    " FROM TB_MOVIMENTACAO " & _
                                    " WHERE " & _
                                    " COD_LOJA = '" & sCodLoja & "'"
        Catch ex As Exception
            SelectMaxMovimentacao = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Finds products for one loja by any of three keys. sCodigos is spliced into three IN lists,
    ''' so it must arrive as a ready, non-empty SQL list such as '0000000000789','123'. Product and
    ''' alternative codes are compared after being normalised to 13 characters: shorter codes are
    ''' left-padded with zeros and longer ones are cut to their first 13. Example: COD_PRODUTO '789'
    ''' becomes '0000000000789', so that list entry matches it, and the raw COD_PRODUTO IN test
    ''' still catches an unpadded '789'.
    ''' </summary>
    Public Shared Function SelectProdAlt(ByVal sCodigos As String, ByVal sCodLoja As String) As String
        ' COD_PRODUTO1 and COD_ALTERNATIVO1 return the normalised forms next to the raw codes, and
        ' a product with several alternative codes gives one row per code. When a product has no
        ' alternative code, COD_ALTERNATIVO is NULL, the CASE yields NULL and that IN test never
        ' matches. PE.COD_LOJA is tested in WHERE, so a product without a TB_PRODUTO_ESTOQUE row
        ' for the loja is dropped even though the join is an outer join.
        SelectProdAlt = "SELECT " & vbCrLf & _
                        " PB.COD_PRODUTO, " & vbCrLf & _
                        " (CASE WHEN LEN(PB.COD_PRODUTO) < 13 THEN replicate('0',13 - LEN(PB.COD_PRODUTO) ) + PB.COD_PRODUTO " & _
                        "ELSE LEFT(PB.COD_PRODUTO,13) END) AS COD_PRODUTO1, " & vbCrLf & _
                        " PB.DSC_PRODUTO, " & vbCrLf & _
                        " CA.COD_ALTERNATIVO, " & vbCrLf & _
                        " (CASE WHEN LEN(CA.COD_ALTERNATIVO) < 13 THEN replicate('0',13 - LEN(CA.COD_ALTERNATIVO) ) + CA.COD_ALTERNATIVO " & _
                        "ELSE LEFT(CA.COD_ALTERNATIVO,13) END) AS COD_ALTERNATIVO1, " & vbCrLf & _
                        " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE " & vbCrLf & _
                        " FROM TB_PRODUTO_BASICO PB " & vbCrLf & _
                        " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf & _
                        " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
                        " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO CA ON " & vbCrLf & _
                        " CA.COD_PRODUTO = PE.COD_PRODUTO And " & vbCrLf & _
                        " CA.COD_LOJA = PE.COD_LOJA " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " PE.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                        " ((CASE WHEN LEN(PB.COD_PRODUTO) < 13 THEN replicate('0',13 - LEN(PB.COD_PRODUTO) ) + PB.COD_PRODUTO " & _
                                "ELSE LEFT(PB.COD_PRODUTO,13) END) IN (" & sCodigos & ") OR " & vbCrLf & _
                        " (CASE WHEN LEN(CA.COD_ALTERNATIVO) < 13 THEN replicate('0',13 - LEN(CA.COD_ALTERNATIVO) ) + CA.COD_ALTERNATIVO " & _
                                "ELSE LEFT(CA.COD_ALTERNATIVO,13) END) IN (" & sCodigos & ") OR " & vbCrLf & _
                        " PB.COD_PRODUTO IN (" & sCodigos & "))" & vbCrLf
    End Function

    ''' <summary>
    ''' Builds the product query for one loja and a list of codes, with optional narrowing by fiscal
    ''' operation and by an inventory. sCodProduto and sCodAlt are spliced into IN lists as given,
    ''' so they must already be quoted, comma-separated SQL values. sCodProduto is used in both
    ''' branches at the end, so it must never be empty.
    ''' </summary>
    Public Shared Function SelectProduto(ByVal sCodLoja As String, ByVal sCodProduto As String, _
                                         ByVal sCodAlt As String, ByVal sFlgOpe As String, ByVal sNumInv As String)
        ' sFlg stays empty unless sFlgOpe is "E" or "S". Any other value, including an empty one,
        ' adds no FLG_OPERACAO condition, so fiscal rows of every FLG_OPERACAO can join and one
        ' product may come back once per matching fiscal row.
        Dim sFlg As String = String.Empty
        Try
            If sFlgOpe = "E" Then
                sFlg = " And TB_OPERACAO_FISCAL.FLG_OPERACAO ='E'" & vbCrLf
            ElseIf sFlgOpe = "S" Then
                sFlg = " AND TB_OPERACAO_FISCAL.FLG_OPERACAO ='S'" & vbCrLf
            End If
            ' DISTINCT removes rows that are exact duplicates after the joins. A product with more
            ' than one alternative code, or more than one matching TB_OPERACAO_FISCAL row, still
            ' yields several rows because those columns are in the select list. ISNULL defaults
            ' QTA_EMBALAGEM to 1 and the stock, price and percentage columns to 0.
            ' DSC_CLASSIFICACAO is selected twice.
            SelectProduto = " SELECT DISTINCT" & vbCrLf & _
                            "    TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf & _
                            "    TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
                            "    TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf & _
                            "    TB_PRODUTO_ESTOQUE.FLAG_CONTROLE," & vbCrLf & _
                            "    TB_PRODUTO_BASICO.COD_CLASSIFICACAO," & vbCrLf & _
                            "    TB_PRODUTO_ESTOQUE.FLAG_KIT," & vbCrLf & _
                            "    ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM," & vbCrLf & _
                            "    ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE," & vbCrLf & _
                            "    ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA," & vbCrLf & _
                            "    ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                            "    ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU," & vbCrLf & _
                            "    TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.FLG_CGCPF," & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.FLG_PIS, " & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.FLG_COFINS, " & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbCrLf & _
                            "    ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf & _
                            "    ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
                            "    TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf & _
                            "    ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO,  " & vbCrLf & _
                            "    TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf & _
                            "    TB_CFOP.COD_CFOP, " & vbCrLf & _
                            "    ISNULL(TB_MVA.PER_ESTADUAL,0) AS PER_ESTADUAL," & vbCrLf & _
                            "    ISNULL(TB_MVA.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL," & vbCrLf & _
                            "    TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO " & vbCrLf & _
                            " FROM TB_PRODUTO_BASICO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE " & vbCrLf & _
                            " ON TB_PRODUTO_ESTOQUE.COD_PRODUTO =TB_PRODUTO_BASICO.COD_PRODUTO" & vbCrLf & _
                            " LEFT OUTER JOIN TB_OPERACAO_FISCAL " & vbCrLf & _
                            " ON TB_OPERACAO_FISCAL.COD_CLASSIFICACAO  = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf & _
                            " AND TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf & _
                            " AND TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO ='M'" & vbCrLf
            ' sFlg is appended right after the TB_OPERACAO_FISCAL join conditions, so it becomes
            ' part of that ON clause rather than the WHERE. A product with no matching fiscal row
            ' is therefore kept, with NULL fiscal columns. Moving this append below the later
            ' joins would attach the filter to a different join.
            SelectProduto = SelectProduto & sFlg
            ' The TB_INVENTARIO_PRODUTO join is added under the same test as the WHERE conditions
            ' further down. The two must stay in step, because those conditions refer to columns
            ' that only this join provides.
            If sNumInv <> String.Empty Then
                SelectProduto = SelectProduto & _
                                "   LEFT OUTER JOIN TB_INVENTARIO_PRODUTO" & vbCrLf & _
                                "     ON TB_INVENTARIO_PRODUTO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf & _
                                "     AND TB_INVENTARIO_PRODUTO.COD_PRODUTO  = TB_PRODUTO_ESTOQUE.COD_PRODUTO" & vbCrLf
            End If
            ' The WHERE on TB_PRODUTO_ESTOQUE.COD_LOJA, with the loja concatenated in quotes,
            ' keeps only products that have a stock row for that loja. TB_MVA and
            ' TB_CODIGO_ALTERNATIVO are matched to the loja through TB_PRODUTO_ESTOQUE, so
            ' alternative codes from other lojas are not returned.
            SelectProduto = SelectProduto & _
                            " LEFT OUTER JOIN TB_CFOP " & vbCrLf & _
                            "  ON TB_CFOP.IDE_CFOP  = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CLASSIFICACAO " & vbCrLf & _
                            "  ON TB_CLASSIFICACAO.COD_CLASSIFICACAO  = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf & _
                            " LEFT OUTER JOIN TB_MVA" & vbCrLf & _
                            "  ON TB_MVA.COD_MVA  = TB_OPERACAO_FISCAL.COD_MVA " & vbCrLf & _
                            "  AND TB_MVA.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf & _
                            " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO " & vbCrLf & _
                            "  ON TB_CODIGO_ALTERNATIVO.COD_PRODUTO =TB_PRODUTO_ESTOQUE.COD_PRODUTO" & vbCrLf & _
                            "  AND TB_CODIGO_ALTERNATIVO.COD_LOJA =TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf & _
                            " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA='" & sCodLoja & "' " & vbCrLf
            If sNumInv <> String.Empty Then
                ' Testing TB_INVENTARIO_PRODUTO columns in WHERE means only products listed in
                ' inventory sNumInv are returned. Items whose status is 'F' drop out, which
                ' includes items closed by UpDateInvProduto. A NULL status also fails the <> test
                ' and is excluded. The vbTab only separates tokens.
                SelectProduto = SelectProduto & vbTab & "AND TB_INVENTARIO_PRODUTO.NRO_INVENTARIO ='" & sNumInv & "' " & vbCrLf & _
                                                "   AND TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO <>'F'"
            End If


            ' With alternative codes, a product matches if either list hits. Example: sCodAlt
            ' "'111'" with sCodProduto "'222'" returns product 222 and any product whose
            ' alternative code is 111. Without alternative codes, only COD_PRODUTO is tested. The
            ' parentheses keep the OR from escaping the AND conditions added before it.
            If sCodAlt <> String.Empty Then
                SelectProduto = SelectProduto & " AND (TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO IN(" & sCodAlt & ") " & vbCrLf & _
                          " OR TB_PRODUTO_BASICO.COD_PRODUTO IN(" & sCodProduto & ")) " & vbCrLf
            Else
                SelectProduto = SelectProduto & " AND  TB_PRODUTO_BASICO.COD_PRODUTO IN(" & sCodProduto & ") " & vbCrLf
            End If
        Catch ex As Exception
            SelectProduto = String.Empty
        End Try
    End Function

    Public Shared Function InsertMovimentacao() As String
        Try
            InsertMovimentacao = " INSERT INTO TB_MOVIMENTACAO(  " & vbCrLf & _
                                 " NRO_MOVIMENTACAO, " & vbCrLf & _
                                 " DTA_MOVIMENTACAO, " & vbCrLf & _
                                 " COD_LOJA, " & vbCrLf & _
                                 " DSC_MOVIMENTACAO, " & vbCrLf & _
                                 " COD_USUARIO, " & vbCrLf & _
                                 " DTA_HRA_NOTA, " & vbCrLf & _
                                 " FLG_OPERACAO, " & vbCrLf & _
                                 " VLR_OPERACAO, " & vbCrLf & _
                                 " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                 " COD_OCORRENCIA_ESTOQUE) " & vbCrLf & _
                                 " VALUES ( " & vbCrLf & _
                                 " @NROMOVIMENTACAO," & vbCrLf & _
                                 " @DTAMOVIMENTACAO," & vbCrLf & _
                                 " @CODLOJA," & vbCrLf & _
                                 " @DSCMOVIMENTACAO," & vbCrLf & _
                                 " @CODUSUARIO," & vbCrLf & _
                                 " @DTAHRANOTA," & vbCrLf & _
                                 " @FLGOPERACAO," & vbCrLf & _
                                 " @VLROPERACAO," & vbCrLf & _
                                 " GETDATE()," & vbCrLf & _
                                 " @CODOCORRENCIAESTOQUE) " & vbCrLf
        Catch ex As Exception
            InsertMovimentacao = String.Empty
        End Try
    End Function

    Public Shared Function InsertMovItens(ByVal sCodProd As String, ByVal sDscdProd As String, _
                                          ByVal iIdeSeq As Integer, _
                                          ByVal dVlrItem As Decimal, _
                                          ByVal dVlrLiquido As Decimal, _
                                          ByVal dQtdEmb As Decimal, _
                                          ByVal dQtdEst As Decimal, _
                                          ByVal dQtdPed As Decimal, _
                                          ByVal dQtdEstAnt As Decimal, _
                                          ByVal dVlrPmu As Decimal, _
                                          ByVal sFlgOper As String, _
                                          ByVal sPrimeiro As String, _
                                          ByVal sFlgKit As String, _
                                          ByVal sFlgControle As String, _
                                          ByVal sCodUni As String, _
                                          ByVal sDscClassificao As String) As String
        ' The two free-text values are cleaned differently. sDscdProd has every ' and % removed,
        ' so D'AGUA 10% is stored as DAGUA 10. sDscClassificao has each ' doubled, so the stored
        ' value keeps the apostrophe as D'AGUA.
        Try
            ' Each decimal is written with ToString, which follows the current culture, and then
            ' any comma is turned into a dot so SQL reads a number; for example "12,5" becomes
            ' 12.5. dVlrItem fills both VLR_ITEM and VLR_COMPRA, dVlrLiquido fills both VLR_BASE
            ' and VLR_LIQUIDO, and COD_VENDEDOR takes @CODUSUARIO. iIdeSeq is written as a quoted
            ' string, such as '3'.
            InsertMovItens = " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf & _
                             " COD_PRODUTO, " & vbCrLf & _
                             " DSC_PRODUTO, " & vbCrLf & _
                             " NRO_MOVIMENTACAO, " & vbCrLf & _
                             " FLG_MOVIMENTACAO, " & vbCrLf & _
                             " DTA_MOVIMENTACAO, " & vbCrLf & _
                             " IDE_SEQFIS, " & vbCrLf & _
                             " COD_VENDEDOR, " & vbCrLf & _
                             " VLR_ITEM, " & vbCrLf & _
                             " VLR_COMPRA, " & vbCrLf & _
                             " VLR_BASE, " & vbCrLf & _
                             " VLR_LIQUIDO, " & vbCrLf & _
                             " QTD_EMBALAGEM, " & vbCrLf & _
                             " QTD_ESTOQUE, " & vbCrLf & _
                             " QTD_PEDIDO, " & vbCrLf & _
                             " QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                             " VLR_PMU, " & vbCrLf & _
                             " COD_UNIDADE, " & vbCrLf & _
                             " DSC_OPERACAO, " & vbCrLf & _
                             " FLG_OPERACAO, " & vbCrLf & _
                             " FLG_PRIMEIRO, " & vbCrLf & _
                             " FLG_CONTROLE, " & vbCrLf & _
                             " FLG_KIT, " & vbCrLf & _
                             " COD_LOJA, " & vbCrLf & _
                             " DSC_CLASSIFICACAO, " & vbCrLf & _
                             " DTA_ULT_ALTERACAO) " & vbCrLf & _
                             " VALUES" & vbCrLf & _
                             " ('" & sCodProd & "', " & vbCrLf & _
                             " '" & sDscdProd.Replace("'", "").Replace("%", "") & "', " & vbCrLf & _
                             " @NROMOVIMENTACAO, " & vbCrLf & _
                             " @FLGMOVIMENTACAO, " & vbCrLf & _
                             " @DTAMOVIMENTACAO, " & vbCrLf & _
                             " '" & iIdeSeq & "', " & vbCrLf & _
                             " @CODUSUARIO, " & vbCrLf & _
                             " " & dVlrItem.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrItem.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrLiquido.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrLiquido.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdEmb.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdEst.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdPed.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdEstAnt.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrPmu.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " '" & sCodUni & "', " & vbCrLf & _
                             " @DSCOPERACAO, " & vbCrLf & _
                             " '" & sFlgOper & "', " & vbCrLf & _
                             " '" & sPrimeiro & "', " & vbCrLf & _
                             " '" & sFlgControle & "', " & vbCrLf & _
                             " '" & sFlgKit & "', " & vbCrLf & _
                             " @CODLOJA, " & vbCrLf & _
                             " '" & sDscClassificao.Replace("'", "''") & "', " & vbCrLf & _
                             " GETDATE()) " & vbCrLf
        Catch ex As Exception
            InsertMovItens = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds the same item insert as InsertMovItens plus the fiscal columns NRO_CFOP, VLR_IPI,
    ''' COD_TRIBUTACAO, COD_SITUACAO, PER_TRIBUTACAO, PER_SITUACAO, COD_MVA, COD_ORIGEM, FLG_CGCPF,
    ''' COD_PIS, FLG_PIS, COD_COFINS and FLG_COFINS. The argument order does not follow the column
    ''' order; for example, dPerTrb comes late in the list but fills PER_TRIBUTACAO ahead of
    ''' PER_SITUACAO. Named arguments avoid swapping values of the same type.
    ''' </summary>
    Public Shared Function InsertMovItensF(ByVal sCodProd As String, ByVal sDscdProd As String, _
                                        ByVal iIdeSeq As Integer, _
                                        ByVal dVlrItem As Decimal, _
                                        ByVal dVlrLiquido As Decimal, _
                                        ByVal dQtdEmb As Decimal, _
                                        ByVal dQtdEst As Decimal, _
                                        ByVal dQtdPed As Decimal, _
                                        ByVal dQtdEstAnt As Decimal, _
                                        ByVal dVlrPmu As Decimal, _
                                       ByVal sCodMva As String, _
                                       ByVal sFlgOper As String, _
                                       ByVal sPrimeiro As String, _
                                       ByVal sFlgKit As String, _
                                       ByVal sFlgControle As String, _
                                       ByVal sCodPis As String, _
                                       ByVal sCodCofins As String, _
                                       ByVal sFlgCofins As String, _
                                           ByVal sFlgPis As String, _
                                           ByVal dVlrIpi As Decimal, _
                                           ByVal sCodTrb As String, _
                                           ByVal sCodSit As String, _
                                           ByVal dPerSit As Decimal, _
                                           ByVal sDscClas As String, _
                                           ByVal sCFOP As String, _
                                           ByVal sCodOrg As String, _
                                       ByVal sFlgCpf As String, _
                                       ByVal dPerTrb As Decimal, _
                                       ByVal sCodUni As String) As String
        Try
            ' sCFOP is stored in NRO_CFOP as a quoted string. dVlrIpi, dPerTrb and dPerSit are
            ' written unquoted after the same comma-to-dot step as the other decimals. The
            ' description and classification are cleaned the same way as in InsertMovItens.
            InsertMovItensF = " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf & _
                             " COD_PRODUTO, " & vbCrLf & _
                             " DSC_PRODUTO, " & vbCrLf & _
                             " NRO_MOVIMENTACAO, " & vbCrLf & _
                             " FLG_MOVIMENTACAO, " & vbCrLf & _
                             " DTA_MOVIMENTACAO, " & vbCrLf & _
                             " IDE_SEQFIS, " & vbCrLf & _
                             " COD_VENDEDOR, " & vbCrLf & _
                             " VLR_ITEM, " & vbCrLf & _
                             " VLR_COMPRA, " & vbCrLf & _
                             " VLR_BASE, " & vbCrLf & _
                             " VLR_LIQUIDO, " & vbCrLf & _
                             " QTD_EMBALAGEM, " & vbCrLf & _
                             " QTD_ESTOQUE, " & vbCrLf & _
                             " QTD_PEDIDO, " & vbCrLf & _
                             " QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                             " VLR_PMU, " & vbCrLf & _
                             " DSC_CLASSIFICACAO, " & vbCrLf & _
                             " NRO_CFOP, " & vbCrLf & _
                             " VLR_IPI, " & vbCrLf & _
                             " COD_TRIBUTACAO, " & vbCrLf & _
                             " COD_UNIDADE, " & vbCrLf & _
                             " COD_SITUACAO, " & vbCrLf & _
                             " PER_TRIBUTACAO, " & vbCrLf & _
                             " PER_SITUACAO, " & vbCrLf & _
                             " COD_MVA, " & vbCrLf & _
                             " COD_ORIGEM, " & vbCrLf & _
                             " FLG_CGCPF, " & vbCrLf & _
                             " DSC_OPERACAO, " & vbCrLf & _
                             " COD_PIS, " & vbCrLf & _
                             " FLG_PIS, " & vbCrLf & _
                             " COD_COFINS, " & vbCrLf & _
                             " FLG_COFINS, " & vbCrLf & _
                             " FLG_OPERACAO, " & vbCrLf & _
                             " FLG_PRIMEIRO, " & vbCrLf & _
                             " FLG_CONTROLE, " & vbCrLf & _
                             " FLG_KIT, " & vbCrLf & _
                             " COD_LOJA, " & vbCrLf & _
                             " DTA_ULT_ALTERACAO) " & vbCrLf & _
                             " VALUES" & vbCrLf & _
                             " ('" & sCodProd & "', " & vbCrLf & _
                             " '" & sDscdProd.Replace("'", "").Replace("%", "") & "', " & vbCrLf & _
                             " @NROMOVIMENTACAO, " & vbCrLf & _
                             " @FLGMOVIMENTACAO, " & vbCrLf & _
                             " @DTAMOVIMENTACAO, " & vbCrLf & _
                             " '" & iIdeSeq & "', " & vbCrLf & _
                             " @CODUSUARIO, " & vbCrLf & _
                             " " & dVlrItem.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrItem.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrLiquido.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrLiquido.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdEmb.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdEst.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdPed.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dQtdEstAnt.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dVlrPmu.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " '" & sDscClas.Replace("'", "''") & "', " & vbCrLf & _
                             " '" & sCFOP & "', " & vbCrLf & _
                             " " & dVlrIpi.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " '" & sCodTrb & "', " & vbCrLf & _
                             " '" & sCodUni & "', " & vbCrLf & _
                             " '" & sCodSit & "', " & vbCrLf & _
                             " " & dPerTrb.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " " & dPerSit.ToString.Replace(",", ".") & ", " & vbCrLf & _
                             " '" & sCodMva & "', " & vbCrLf & _
                             " '" & sCodOrg & "', " & vbCrLf & _
                             " '" & sFlgCpf & "', " & vbCrLf & _
                             " @DSCOPERACAO, " & vbCrLf & _
                             " '" & sCodPis & "', " & vbCrLf & _
                             " '" & sFlgPis & "', " & vbCrLf & _
                             " '" & sCodCofins & "', " & vbCrLf & _
                             " '" & sFlgCofins & "', " & vbCrLf & _
                             " '" & sFlgOper & "', " & vbCrLf & _
                             " '" & sPrimeiro & "', " & vbCrLf & _
                             " '" & sFlgControle & "', " & vbCrLf & _
                             " '" & sFlgKit & "', " & vbCrLf & _
                             " @CODLOJA, " & vbCrLf & _
                             " GETDATE()) " & vbCrLf
        Catch ex As Exception
            InsertMovItensF = String.Empty
        End Try
    End Function

    Public Shared Function InsertProdInventario(ByVal sCodProd As String, ByVal sDscProd As String, _
                                                ByVal dQtdEst As Decimal, _
                                                ByVal iNroSeq As Integer, _
                                                ByVal dQtdEstMin As Decimal, _
                                                ByVal iPage As Integer) As String
        Try
            InsertProdInventario = "INSERT INTO TB_INVENTARIO_PRODUTO(" & vbCrLf & _
                                   " NRO_INVENTARIO," & vbCrLf & _
                                   " COD_LOJA," & vbCrLf & _
                                   " STATUS_INVENTARIO_PRODUTO," & vbCrLf & _
                                   " QTD_INFORMADO," & vbCrLf & _
                                   " COD_PRODUTO," & vbCrLf & _
                                   " DSC_PRODUTO," & vbCrLf & _
                                   " QTD_ESTOQUE," & vbCrLf & _
                                   " NRO_SEQ," & vbCrLf & _
                                   " QTA_ESTOQUE_MINIMO," & vbCrLf & _
                                   " NRO_PAGINA," & vbCrLf & _
                                   " DTA_ULT_ALTERACAO)" & vbCrLf & _
                                   " VALUES (" & vbCrLf & _
                                   " @NROINVENTARIO," & vbCrLf & _
                                   " @CODLOJA," & vbCrLf & _
                                   " @STATUSINVENTARIOPRODUTO," & vbCrLf & _
                                   " @QTDINFORMADO," & vbCrLf & _
                                   " '" & sCodProd & "'," & vbCrLf & _
                                   " '" & sDscProd & "'," & vbCrLf & _
                                   " " & dQtdEst.ToString.Replace(",", ".") & "," & vbCrLf & _
                                   " " & iNroSeq & "," & vbCrLf & _
                                   " " & dQtdEstMin.ToString.Replace(",", ".") & "," & vbCrLf & _
                                   " " & iPage & ", GETDATE())" & vbCrLf
        Catch ex As Exception
            InsertProdInventario = String.Empty
        End Try
    End Function

    Public Shared Function UpdateEstoque(ByVal dQtdEst As Decimal, ByVal sCodProd As String) As String
        Try
            UpdateEstoque = " UPDATE TB_PRODUTO_ESTOQUE SET " & _
                            " QTA_ESTOQUE =" & dQtdEst.ToString.Replace(",", ".") & ", " & _
                            " FLG_CONCILIACAO='S'," & vbCrLf & _
                            " DTA_ULT_ALTERACAO =GETDATE() " & _
                            " WHERE " & _
                            " COD_PRODUTO IN (" & sCodProd & ") AND " & _
                            " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            UpdateEstoque = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists items of inventory sNroInv at loja sloja that still have status 'A' and whose codes
    ''' are not in sProduto. Example: items 001, 002 and 003, all 'A', with sProduto "'001'", return
    ''' 002 and 003. The columns match SelectProduto's except that COD_ALTERNATIVO is left out, and
    ''' the fiscal join is fixed to FLG_OPERACAO 'S'. sProduto must be a non-empty quoted list.
    ''' </summary>
    Public Shared Function SelectProdutosZerados(ByVal sloja As String, _
                                                 ByVal sNroInv As String, _
                                                 ByVal sProduto As String) As String
        Try
            ' The query starts from TB_INVENTARIO_PRODUTO, so an item is returned even without a
            ' TB_PRODUTO_BASICO or stock row. In that case the product columns are NULL and the
            ' ISNULL columns take their defaults, such as QTA_EMBALAGEM 1 and QTA_ESTOQUE 0.
            SelectProdutosZerados = " SELECT DISTINCT TB_INVENTARIO_PRODUTO.COD_PRODUTO," & vbCrLf & _
                                    "    TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
                                    "    TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf & _
                                    "    TB_PRODUTO_ESTOQUE.FLAG_CONTROLE," & vbCrLf & _
                                    "    TB_PRODUTO_BASICO.COD_CLASSIFICACAO," & vbCrLf & _
                                    "    TB_PRODUTO_ESTOQUE.FLAG_KIT," & vbCrLf & _
                                    "    ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM," & vbCrLf & _
                                    "    ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE," & vbCrLf & _
                                    "    ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA," & vbCrLf & _
                                    "    ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                                    "    ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU," & vbCrLf & _
                                    "    TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.FLG_CGCPF," & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.FLG_PIS, " & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.FLG_COFINS, " & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbCrLf & _
                                    "    ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf & _
                                    "    ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
                                    "    TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf & _
                                    "    ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO,  " & vbCrLf & _
                                    "    TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf & _
                                    "    TB_CFOP.COD_CFOP, " & vbCrLf & _
                                    "    ISNULL(TB_MVA.PER_ESTADUAL,0) AS PER_ESTADUAL," & vbCrLf & _
                                    "    ISNULL(TB_MVA.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL" & vbCrLf & _
                                    "  FROM TB_INVENTARIO_PRODUTO" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_PRODUTO_BASICO " & vbCrLf & _
                                    "    ON TB_PRODUTO_BASICO.COD_PRODUTO =TB_INVENTARIO_PRODUTO.COD_PRODUTO" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE " & vbCrLf & _
                                    "    ON TB_PRODUTO_ESTOQUE.COD_PRODUTO =TB_PRODUTO_BASICO.COD_PRODUTO" & vbCrLf & _
                                    "    AND TB_PRODUTO_ESTOQUE.COD_LOJA =TB_INVENTARIO_PRODUTO.COD_LOJA" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL " & vbCrLf & _
                                    "    ON TB_OPERACAO_FISCAL.COD_CLASSIFICACAO  = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf & _
                                    "    AND TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf & _
                                    "    AND TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO ='M'" & vbCrLf & _
                                    "    AND TB_OPERACAO_FISCAL.FLG_OPERACAO ='S'" & vbCrLf & _
                                    "    AND TB_OPERACAO_FISCAL.COD_LOJA =TB_INVENTARIO_PRODUTO.COD_LOJA" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_CFOP " & vbCrLf & _
                                    "    ON TB_CFOP.IDE_CFOP  = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
                                    " LEFT OUTER JOIN TB_CLASSIFICACAO " & vbCrLf & _
                                    "    ON TB_CLASSIFICACAO.COD_CLASSIFICACAO  = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf & _
                                    " LEFT OUTER JOIN TB_MVA" & vbCrLf & _
                                    "    ON TB_MVA.COD_MVA  = TB_OPERACAO_FISCAL.COD_MVA " & vbCrLf & _
                                    "    AND TB_MVA.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf & _
                                    "  WHERE TB_INVENTARIO_PRODUTO.COD_LOJA='" & sloja & "' " & vbCrLf & _
                                    "        AND TB_INVENTARIO_PRODUTO.NRO_INVENTARIO ='" & sNroInv & "'" & vbCrLf & _
                                    "        AND TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO ='A'" & vbCrLf & _
                                    "        AND TB_INVENTARIO_PRODUTO.COD_PRODUTO NOT IN  (" & sProduto & ")" & vbCrLf
        Catch ex As Exception
            SelectProdutosZerados = String.Empty
        End Try
    End Function

    Public Shared Function UpdateCabInventario() As String
        Try
            ' The batch is built in three appends: the IF NOT EXISTS test with BEGIN, then the
            ' INSERT closed by END, then ELSE with the UPDATE in its own BEGIN and END. The pairs
            ' must stay balanced across the appends for the batch to parse.
            UpdateCabInventario = "IF NOT EXISTS " & _
                                    "(SELECT NRO_INVENTARIO FROM TB_INVENTARIO  " & _
                                    "WHERE NRO_INVENTARIO = @NROINVENTARIO AND  COD_LOJA = @CODLOJA) " & vbCrLf & _
                                  "BEGIN " & vbCrLf
            UpdateCabInventario = UpdateCabInventario & _
                                  "INSERT INTO TB_INVENTARIO(" & vbCrLf & _
                                  " NRO_INVENTARIO," & vbCrLf & _
                                  " STATUS_INVENTARIO," & vbCrLf & _
                                  " TIP_INVENTARIO," & vbCrLf & _
                                  " DTA_MOVIMENTACAO," & vbCrLf & _
                                  " COD_USUARIO," & vbCrLf & _
                                  " VLR_ESTOQUE," & vbCrLf & _
                                  " VLR_INFORMADO," & vbCrLf & _
                                  " COD_LOJA," & vbCrLf & _
                                  " COD_TIPO_DIGITACAO," & vbCrLf & _
                                  " DTA_ULT_ALTERACAO)" & vbCrLf & _
                                  " VALUES (" & vbCrLf & _
                                  " @NROINVENTARIO," & vbCrLf & _
                                  " @STATUSINVENTARIO," & vbCrLf & _
                                  " @TIPINVENTARIO," & vbCrLf & _
                                  " @DTAMOVIMENTACAO," & vbCrLf & _
                                  " @CODUSUARIO," & vbCrLf & _
                                  " @VLRESTOQUE," & vbCrLf & _
                                  " @VLRINFORMADO," & vbCrLf & _
                                  " @CODLOJA," & vbCrLf & _
                                  " @CODTIPODIGITACAO," & vbCrLf & _
                                  " GETDATE())" & vbCrLf & _
                                  " END " & vbCrLf
            UpdateCabInventario = UpdateCabInventario & _
                                  " ELSE" & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "   UPDATE TB_INVENTARIO SET " & vbCrLf & _
                                  "      STATUS_INVENTARIO = @STATUSINVENTARIO, " & vbCrLf & _
                                  "      TIP_INVENTARIO = @TIPINVENTARIO, " & vbCrLf & _
                                  "      DTA_MOVIMENTACAO = @DTAMOVIMENTACAO, " & vbCrLf & _
                                  "      COD_USUARIO = @CODUSUARIO, " & vbCrLf & _
                                  "      VLR_ESTOQUE = @VLRESTOQUE, " & vbCrLf & _
                                  "      VLR_INFORMADO = @VLRINFORMADO, " & vbCrLf & _
                                  "      COD_TIPO_DIGITACAO= @CODTIPODIGITACAO, " & vbCrLf & _
                                  "      DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                                  "   WHERE " & vbCrLf & _
                                  "      NRO_INVENTARIO = @NROINVENTARIO AND " & vbCrLf & _
                                  "      COD_LOJA = @CODLOJA" & vbCrLf & _
                                  " END " & vbCrLf
        Catch ex As Exception
            UpdateCabInventario = String.Empty
        End Try
    End Function

    Public Shared Function UpdateInventario() As String
        Try
            UpdateInventario = "UPDATE TB_INVENTARIO SET " & vbCrLf & _
                                "    STATUS_INVENTARIO = 'F'," & vbCrLf & _
                                "    DTA_MOVIMENTACAO = @DTAMOVIMENTACAO," & vbCrLf & _
                                "    COD_USUARIO = @CODUSUARIO," & vbCrLf & _
                                "    VLR_INFORMADO = @VLRINFORMADO," & vbCrLf & _
                                "    VLR_ESTOQUE = @VLRESTOQUE," & vbCrLf & _
                                "    DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf & _
                                " WHERE " & vbCrLf & _
                                "    COD_LOJA = @CODLOJA AND" & vbCrLf & _
                                "    NRO_INVENTARIO=@NROMOVIMENTACAO" & vbCrLf
        Catch ex As Exception
            UpdateInventario = String.Empty
        End Try
    End Function

    Public Shared Function UpDateInvProduto(ByVal sCodProd As String, ByVal dEsqInf As Decimal) As String
        Try
            ' QTD_ESTOQUE is refilled by a correlated subquery that reads TB_PRODUTO_ESTOQUE for
            ' the same product and @CODLOJA at the moment the update runs. If UpdateEstoque has
            ' already changed the product, the new quantity is captured; otherwise the previous
            ' one is. When there is no stock row the subquery returns no row, so the ISNULL inside
            ' it never applies and QTD_ESTOQUE becomes NULL.
            UpDateInvProduto = " UPDATE TB_INVENTARIO_PRODUTO SET " & vbCrLf & _
                                "    QTD_INFORMADO = " & dEsqInf.ToString.Replace(",", ".") & "," & vbCrLf & _
                                "    STATUS_INVENTARIO_PRODUTO = 'F'," & vbCrLf & _
                                "    FLG_FECHAMENTO='S'," & vbCrLf & _
                                "    COD_USUARIO=@CODUSUARIO," & vbCrLf & _
                                "    QTD_ESTOQUE=(SELECT ISNULL(QTA_ESTOQUE,0) AS QTD_ESTOQUE FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                                "                   WHERE COD_LOJA=@CODLOJA AND COD_PRODUTO= TB_INVENTARIO_PRODUTO.COD_PRODUTO )," & vbCrLf & _
                                "    DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf & _
                                " WHERE " & vbCrLf & _
                                "    NRO_INVENTARIO = @NROMOVIMENTACAO AND " & vbCrLf & _
                                "    COD_PRODUTO IN (" & sCodProd & ") AND " & vbCrLf & _
                                "    COD_LOJA = @CODLOJA" & vbCrLf
        Catch ex As Exception
            UpDateInvProduto = String.Empty
        End Try
    End Function

End Class
