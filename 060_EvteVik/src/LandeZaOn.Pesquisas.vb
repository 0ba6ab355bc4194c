' Builds SQL Server command text as plain strings for a store system: a batch of dated cleanup
' deletes, the next inventory number, fiscal-operation and product-tax lookups, and product
' listings. No method here opens a connection or runs anything; each returns text (or, for the
' cleanup, a list of text and label pairs) that the caller executes. Every caller-supplied string
' that ends up inside the SQL passes through EscapaAspas and is wrapped in single quotes. The
' methods share no state, so they can be called in any order. Most wrap their work in Try and
' return an empty string or empty list on any exception, so callers must treat empty as failure.
Partial Public Class LandeZaOn

    ''' <summary>
    ''' Returns one two-item list per purge step: item 0 is the finished statement and item 1 is a
    ''' display label. sDta is the cutoff that rows must be older than, and sCodLoja is the store.
    ''' The steps run in list order, so the list order is also the order the caller executes them.
    ''' </summary>
    Public Shared Function ManutencaoLimpeza(ByVal sCodLoja As String, ByVal sDta As String) As List(Of List(Of String))
        ' Each template uses @param1 where the WHERE keyword goes (nested subqueries included),
        ' @param2 for the quoted cutoff and @param3 for the quoted store. The loop below turns
        ' each template into a full DELETE.
        Dim oRetorno As New List(Of List(Of String))
        Try

            oRetorno.Add(New List(Of String) From {"TB_CFEC @param1 DTA_HRA_VENDA < @param2 AND COD_LOJA = @param3", "NFCe e SAT"})
            oRetorno.Add(New List(Of String) From {"TB_ECOMD @param1 DTA_ORCAMENTO < @param2 AND COD_LOJA = @param3", "Ecommerce-Item"})
            oRetorno.Add(New List(Of String) From {"TB_ECOMC @param1 DTA_ORCAMENTO < @param2 AND COD_LOJA = @param3", "Ecommerce"})
            ' This is the only template with no @param3, so it removes prize rows older than the
            ' cutoff for every store, not just sCodLoja.
            oRetorno.Add(New List(Of String) From {"TB_BRINDE_PREMIO @param1 DTA_BRINDE_PREMIO < @param2", "Brinde"})
            oRetorno.Add(New List(Of String) From {"TB_CAIXA @param1 DTA_HRA_VENDA < @param2 AND COD_LOJA = @param3", "Caixa"})
            oRetorno.Add(New List(Of String) From {"TB_NOTA @param1 DTA_HRA_NOTA < @param2 AND COD_LOJA = @param3", "NFe"})
            oRetorno.Add(New List(Of String) From {"TB_DELETADO @param1 DTA_DELETADO < @param2 AND COD_LOJA = @param3", "Deletados"})
            oRetorno.Add(New List(Of String) From {"TB_ENCOMENDAS @param1 DTA_ENTREGA < @param2 AND COD_LOJA = @param3", "Encomenda"})
            ' Stock-info rows are purged only once DTA_DOWN is filled in; rows still lacking that
            ' date survive regardless of age.
            oRetorno.Add(New List(Of String) From {"TB_INFO_ESTOQUE @param1 DTA_INFO_ESTOQUE < @param2 AND DTA_DOWN IS NOT NULL AND COD_LOJA = @param3", "Estoque-Info"})

            ' Child rows are chosen through a subquery on TB_INVENTARIO, so this entry must stay
            ' ahead of the TB_INVENTARIO purge on the next line. If the order were swapped, the
            ' subquery would find no headers and the old child rows would never be removed.
            oRetorno.Add(New List(Of String) From {"TB_INVENTARIO_PRODUTO @param1 NRO_INVENTARIO IN (SELECT NRO_INVENTARIO FROM TB_INVENTARIO @param1 DTA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3) AND COD_LOJA = @param3", "Inventário-Produto"})
            oRetorno.Add(New List(Of String) From {"TB_INVENTARIO @param1 DTA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3", "Inventário"})
            ' Commission items with STS_COMISSAO 'A' are kept even when older than the cutoff.
            oRetorno.Add(New List(Of String) From {"TB_ITENS_COMISSAO @param1 DTA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3 AND STS_COMISSAO <> 'A'", "Comissão-Item"})
            ' An old controlled-item row is kept if its matching movement row (same store,
            ' product, date and IDE_SEQFIS) has FLG_CONTROLE 'S', or if the product's stock row
            ' has FLAG_CONTROLE 'S'. ISNULL(...,'N') makes a missing match count as not
            ' controlled, so such rows are deleted.
            oRetorno.Add(New List(Of String) From {"TB_ITENS_CONTROLADO @param1 DTA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3 AND ISNULL((SELECT TOP 1 FLG_CONTROLE FROM TB_ITENS_MOVIMENTACAO I @param1 I.COD_LOJA = TB_ITENS_CONTROLADO.COD_LOJA AND I.COD_PRODUTO = TB_ITENS_CONTROLADO.COD_PRODUTO AND I.DTA_MOVIMENTACAO = TB_ITENS_CONTROLADO.DTA_MOVIMENTACAO AND I.IDE_SEQFIS = TB_ITENS_CONTROLADO.IDE_SEQFIS AND I.FLG_CONTROLE = 'S' ),'N') <> 'S' AND  ISNULL((SELECT TOP 1 FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE @param1 COD_LOJA = TB_ITENS_CONTROLADO.COD_LOJA AND COD_PRODUTO = TB_ITENS_CONTROLADO.COD_PRODUTO AND FLAG_CONTROLE = 'S'),'N') <> 'S'", "Controlado-Item"})
            ' Only movement items in status 'Q' are removed. A row is also kept if it or its
            ' product's stock record is flagged controlled, with a NULL flag treated as 'N'.
            oRetorno.Add(New List(Of String) From {"TB_ITENS_MOVIMENTACAO @param1 DTA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3 AND STS_ITEM_MOVIMENTACAO = 'Q' AND ISNULL(FLG_CONTROLE,'N') <> 'S' AND ISNULL((SELECT FLAG_CONTROLE FROM TB_PRODUTO_ESTOQUE @param1 COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND FLAG_CONTROLE = 'S'),'N') <> 'S'", "Movimentacao-Item"})
            ' Items are deleted only while their parent budget in TB_ORCAMENTOS still exists with
            ' status 'Q'. That is why the three child entries come before the TB_ORCAMENTOS purge:
            ' after the parent is gone, the subquery yields NULL, the comparison fails, and the
            ' child rows would stay.
            oRetorno.Add(New List(Of String) From {"TB_ITENS_ORCAMENTO @param1 DTA_ORCAMENTO < @param2 AND COD_LOJA = @param3 AND (SELECT TOP 1 STS_ORCAMENTO FROM TB_ORCAMENTOS @param1 NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND COD_LOJA = TB_ITENS_ORCAMENTO.COD_LOJA AND DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO) = 'Q'", "Orçamento-Item"})
            oRetorno.Add(New List(Of String) From {"TB_PAGTO_ORCAMENTO @param1 DTA_ORCAMENTO < @param2 AND COD_LOJA = @param3 AND (SELECT TOP 1 STS_ORCAMENTO FROM TB_ORCAMENTOS @param1 NRO_ORCAMENTO = TB_PAGTO_ORCAMENTO.NRO_ORCAMENTO AND COD_LOJA = TB_PAGTO_ORCAMENTO.COD_LOJA AND DTA_ORCAMENTO = TB_PAGTO_ORCAMENTO.DTA_ORCAMENTO) = 'Q'", "Orçamento-pagto"})
            ' Same parent-status rule as the item and payment entries above. The embedded line
            ' breaks only spread the text over several lines and do not change the statement.
            oRetorno.Add(New List(Of String) From {"TB_ORCAMENTO_PBM @param1 DTA_ORCAMENTO < @param2 AND COD_LOJA = @param3 AND (SELECT TOP 1 STS_ORCAMENTO FROM TB_ORCAMENTOS @param1 " & vbCrLf &
                          "NRO_ORCAMENTO = TB_ORCAMENTO_PBM.NRO_ORCAMENTO AND " & vbCrLf &
                          "COD_LOJA = TB_ORCAMENTO_PBM.COD_LOJA AND " & vbCrLf &
                          "DTA_ORCAMENTO = TB_ORCAMENTO_PBM.DTA_ORCAMENTO) = 'Q'", "Orçamento-PBM"})

            ' Deletes the budget headers last among the budget tables, and only those in status
            ' 'Q', which matches the condition the child entries check.
            oRetorno.Add(New List(Of String) From {"TB_ORCAMENTOS @param1 DTA_ORCAMENTO < @param2 AND COD_LOJA = @param3 AND STS_ORCAMENTO = 'Q'", "Orçamentos"})
            ' Lots are removed only when STATUS_LOTE is 'E'.
            oRetorno.Add(New List(Of String) From {"TB_LOTE @param1 DTA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3 AND STATUS_LOTE = 'E'", "Lote"})
            oRetorno.Add(New List(Of String) From {"TB_MOVIMENTACAO @param1 DTA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3", "Movimentação"})
            oRetorno.Add(New List(Of String) From {"TB_OCORRENCIA @param1 DTA_OCORRENCIA < @param2 AND COD_LOJA = @param3", "Ocorrência"})
            oRetorno.Add(New List(Of String) From {"TB_PAGAMENTOS @param1 DTA_HRA_MOVIMENTACAO < @param2 AND COD_LOJA = @param3 AND STS_PAGAMENTO = 'Q'", "Pagamentos"})
            ' Order items are selected through a subquery on TB_PEDIDO by emission date and store.
            ' They must be purged before the TB_PEDIDO entry on the next line, for the same reason
            ' as the inventory pair.
            oRetorno.Add(New List(Of String) From {"TB_PEDIDO_PRODUTO @param1 IDE_PEDIDO IN (SELECT IDE_PEDIDO FROM TB_PEDIDO @param1 DTA_EMISSAO < @param2 AND COD_LOJA = @param3 )", "Pedido-Item"})
            oRetorno.Add(New List(Of String) From {"TB_PEDIDO @param1 DTA_EMISSAO < @param2 AND COD_LOJA = @param3", "Pedido"})
            oRetorno.Add(New List(Of String) From {"TB_QUITACAO @param1 DTA_HRA_VENDA < @param2 AND COD_LOJA = @param3", "Quitação"})
            oRetorno.Add(New List(Of String) From {"TB_TITULO_VENDA @param1 DTA_HRA_VENDA < @param2 AND COD_LOJA = @param3", "Título-Venda"})
            oRetorno.Add(New List(Of String) From {"TB_TITULO_FINANCEIRO @param1 DTA_TITULO_FINANCEIRO < @param2 AND COD_LOJA = @param3 AND STS_TITULO_FINANCEIRO = 'Q'", "Título-Financeiro"})
            ' Transfers are filtered by the originating store and by DTA_RECEBIDO. A transfer that
            ' was never received has a NULL date, fails the comparison and is never purged.
            oRetorno.Add(New List(Of String) From {"TB_TRANSLOJA @param1 DTA_RECEBIDO < @param2 AND COD_LOJA_ORIGEM = @param3", "Transferência-Loja"})
            oRetorno.Add(New List(Of String) From {"TB_VDA_MOVCAIXA @param1 DTA_HRA_VENDA < @param2 AND COD_LOJA = @param3", "Movimentação-Caixa"})

            ' This entry is already a complete DELETE with an alias, so the loop only fills
            ' @param2 and @param3 in it. Because the WHERE repeats vd1.sts_venda = 'Q', the outer
            ' join behaves as an inner join: only data rows whose sale exists with status 'Q' go.
            ' READPAST skips rows locked by others instead of waiting for them. The entry sits
            ' before the TB_VENDAS purge so the parent sales are still there to match.
            oRetorno.Add(New List(Of String) From {"delete vd1d from tb_dados_vendas vd1d with(readpast)" & " " &
                         "left outer join tb_vendas vd1 with(readpast) on vd1d.dta_hra_venda = vd1.dta_hra_venda and vd1d.cod_loja = vd1.cod_loja and vd1d.nro_venda = vd1.nro_venda and vd1.sts_venda = 'Q'" & " " &
                         "where vd1d.dta_hra_venda < @param2 and vd1d.cod_loja = @param3 and vd1.sts_venda = 'Q'", "Venda-Dados"})

            ' Sale headers are removed last, only in status 'Q', after their TB_DADOS_VENDAS rows.
            oRetorno.Add(New List(Of String) From {"TB_VENDAS @param1 DTA_HRA_VENDA < @param2 AND COD_LOJA = @param3 AND STS_VENDA = 'Q'", "Venda"})

            ' The loop rewrites item 0 of every entry in place and leaves the labels untouched.
            For i As Integer = 0 To oRetorno.Count - 1
                ' The test looks for "delete " anywhere in the lowercased text. Only the
                ' Venda-Dados entry contains it, so every other entry gets the "delete from"
                ' prefix.
                If oRetorno.Item(i).Item(0).ToLower.IndexOf("delete ") < 0 Then
                    ' Example with sCodLoja = 7: "TB_CAIXA @param1 DTA_HRA_VENDA < @param2 AND
                    ' COD_LOJA = @param3" becomes "delete from TB_CAIXA  where  DTA_HRA_VENDA <
                    ' '<sDta>' AND COD_LOJA = '7'" plus a line break. A quote inside either value
                    ' is doubled by EscapaAspas.
                    oRetorno.Item(i).Item(0) = "delete from " & oRetorno.Item(i).Item(0).Replace("@param1", " where ").Replace("@param2", "'" & EscapaAspas(sDta) & "'").Replace("@param3", "'" & EscapaAspas(sCodLoja) & "'") & vbCrLf
                End If
                ' Runs for every entry. For entries already rewritten above, nothing is left to
                ' replace, so it only adds a second line break. For the prewritten DELETE, this is
                ' the line that actually fills in the cutoff and store.
                oRetorno.Item(i).Item(0) = oRetorno.Item(i).Item(0).Replace("@param1", " where ").Replace("@param2", "'" & EscapaAspas(sDta) & "'").Replace("@param3", "'" & EscapaAspas(sCodLoja) & "'") & vbCrLf
            Next


            Return oRetorno
        Catch ex As Exception
            ' Any exception yields an empty list, so the caller runs no purge steps at all rather
            ' than a partial set.
            Return New List(Of List(Of String))
        End Try
    End Function
    ''' <summary>
    ''' Returns a query whose single row holds the next inventory number for the store and the
    ''' server's current time.
    ''' </summary>
    Public Shared Function NroInventario(ByVal sCodLoja As String) As String
        Try
            ' MAX over the integer cast of NRO_INVENTARIO plus one, with ISNULL supplying 0 when
            ' the store has no inventories. For example, existing numbers 5 and 12 give 13, and no
            ' rows give 1.
            Return " SELECT" &
                   vbCrLf & " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " &
                   vbCrLf & " GETDATE() AS DATA " &
                   vbCrLf & " FROM TB_INVENTARIO" &
                   vbCrLf & " WHERE" &
                   vbCrLf & " COD_LOJA = '" & EscapaAspas(sCodLoja) & "' "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Looks up the fiscal operations for one store, classification, CPF/CNPJ flag, state flag,
    ''' operation and operation type. Each row also carries the product-specific overrides from
    ''' TB_DADOS_OPERACAO as PER_TRIB, COD_TRIB and COD_SIT.
    ''' </summary>
    Public Shared Function Operacao_Especial(ByVal sCodLoja As String, ByVal sCodProd As String, ByVal sCpf As String, ByVal sEstado As String, ByVal sDscClas As String, ByVal sOperacao As String, ByVal sTipoOperacao As String) As String
        Dim sSql As String
        ' The product code sits in the join's ON clause, not the WHERE. An operation with no
        ' TB_DADOS_OPERACAO row for that product is still returned, with the three override
        ' columns NULL. The classification is resolved from its description with TOP 1 and no
        ' ORDER BY, so if several classifications share a description, the server picks one.
        sSql = "  SELECT  " &
        vbCrLf & "  OP.COD_CLASSIFICACAO,  " &
        vbCrLf & "  OP.IDE_CFOP,  " &
        vbCrLf & "  OP.COD_TRIBUTACAO,  " &
        vbCrLf & "  OP.COD_SITUACAO,  " &
        vbCrLf & "  OP.FLG_TIPO_OPERACAO,  " &
        vbCrLf & "  OP.FLG_OPERACAO,  " &
        vbCrLf & "  OP.COD_ORIGEM,  " &
        vbCrLf & "  OP.COD_MVA,  " &
        vbCrLf & "  OP.PER_TRIBUTACAO,  " &
        vbCrLf & "  OP.PER_SITUACAO,  " &
        vbCrLf & "  OP.FLG_CGCPF,  " &
        vbCrLf & "  OP.FLG_ESTADO,  " &
        vbCrLf & "  OP.FLG_PRINCIPAL,  " &
        vbCrLf & "  OP.FLG_ESTADO,  " &
        vbCrLf & "  OP.VLR_IPI,  " &
        vbCrLf & "  OP.DSC_OPERACAO,  " &
        vbCrLf & "  OP.FLG_DEFAULT,  " &
        vbCrLf & "  OP.COD_PIS,  " &
        vbCrLf & "  OP.FLG_PIS,  " &
        vbCrLf & "  OP.COD_COFINS,  " &
        vbCrLf & "  OP.FLG_COFINS,  " &
        vbCrLf & "  OP.COD_LOJA,  " &
        vbCrLf & "  OP.DTA_ULT_ALTERACAO, " &
        vbCrLf & "  DO.PER_TRIBUTACAO AS PER_TRIB, " &
        vbCrLf & "  DO.COD_TRIBUTACAO AS COD_TRIB, " &
        vbCrLf & "  DO.COD_SITUACAO AS COD_SIT " &
        vbCrLf & "  FROM TB_OPERACAO_FISCAL OP  " &
        vbCrLf & "  LEFT OUTER JOIN TB_DADOS_OPERACAO DO ON " &
        vbCrLf & "  DO.COD_CLASSIFICACAO = OP.COD_CLASSIFICACAO AND  " &
        vbCrLf & "  DO.COD_LOJA = OP.COD_LOJA AND  " &
        vbCrLf & "  DO.FLG_CGCPF = OP.FLG_CGCPF AND  " &
        vbCrLf & "  DO.FLG_OPERACAO = OP.FLG_OPERACAO AND  " &
        vbCrLf & "  DO.FLG_TIPO_OPERACAO = OP.FLG_TIPO_OPERACAO AND  " &
        vbCrLf & "  DO.FLG_ESTADO = OP.FLG_ESTADO AND  " &
        vbCrLf & "  DO.COD_PRODUTO = '" & EscapaAspas(sCodProd) & "'  " &
        vbCrLf & "  WHERE  " &
        vbCrLf & "  OP.COD_LOJA = '" & EscapaAspas(sCodLoja) & "' AND  " &
        vbCrLf & "  OP.COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & EscapaAspas(sDscClas) & "') AND  " &
        vbCrLf & "  OP.FLG_CGCPF = '" & EscapaAspas(sCpf) & "' AND  " &
        vbCrLf & "  OP.FLG_ESTADO = '" & EscapaAspas(sEstado) & "' AND  " &
        vbCrLf & "  OP.FLG_OPERACAO = '" & EscapaAspas(sOperacao) & "' AND  " &
        vbCrLf & "  OP.FLG_TIPO_OPERACAO = '" & EscapaAspas(sTipoOperacao) & "'  " &
    vbCrLf
        Return sSql
    End Function
    ''' <summary>
    ''' Returns a query for a product's stored tax data under a given tax regime and UF. PIS and
    ''' COFINS rates are matched on code, flag and UF, and the MVA percentages come from TB_MVA.
    ''' </summary>
    Public Shared Function PesquisaDadosRemoto(ByVal sCodProd As String, ByVal sUf As String, ByVal sRegime As String) As String
        Try
            ' ISNULL turns missing percentages and the IPI value into 0, so readers of the result
            ' can treat them as numbers. NOLOCK reads without taking shared locks, so the row may
            ' reflect uncommitted changes.
            Return " SELECT  " & _
             vbCrLf & " DP.COD_PRODUTO, " & _
             vbCrLf & " DP.UF, " & _
             vbCrLf & " DP.FLG_OPERACAO, " & _
             vbCrLf & " DP.COD_REGIME, " & _
             vbCrLf & " DP.COD_PIS, " & _
             vbCrLf & " DP.COD_COFINS, " & _
             vbCrLf & " DP.COD_SITUACAO, " & _
             vbCrLf & " ISNULL(DP.PER_SITUACAO,0) AS PER_SITUACAO, " & _
             vbCrLf & " DP.COD_ORIGEM, " & _
             vbCrLf & " DP.COD_TRIBUTACAO, " & _
             vbCrLf & " ISNULL(DP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & _
             vbCrLf & " ISNULL(DP.VLR_IPI,0) AS VLR_IPI, " & _
             vbCrLf & " DP.COD_MVA, " & _
             vbCrLf & " DP.FLG_PIS, " & _
             vbCrLf & " DP.FLG_COFINS, " & _
             vbCrLf & " ISNULL(P.PER_PIS,0) AS PER_PIS, " & _
             vbCrLf & " ISNULL(C.PER_COFINS,0) AS PER_COFINS, " & _
             vbCrLf & " M.DSC_MVA, " & _
             vbCrLf & " ISNULL(M.PER_ESTADUAL,0) AS PER_ESTADUAL, " & _
             vbCrLf & " ISNULL(M.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL " & _
             vbCrLf & " FROM TB_DADOS_PRODUTOS DP (NOLOCK)" & _
             vbCrLf & " LEFT OUTER JOIN TB_PIS P (NOLOCK) ON " & _
             vbCrLf & " P.COD_PIS = DP.COD_PIS AND " & _
             vbCrLf & " P.FLAG_PIS = DP.FLG_PIS AND " & _
             vbCrLf & " P.UF = DP.UF " & _
             vbCrLf & " LEFT OUTER JOIN TB_COFINS C (NOLOCK) ON " & _
             vbCrLf & " C.COD_COFINS = DP.COD_COFINS AND " & _
             vbCrLf & " C.FLAG_COFINS = DP.FLG_COFINS AND " & _
             vbCrLf & " C.UF = DP.UF " & _
             vbCrLf & " LEFT OUTER JOIN TB_MVA M (NOLOCK) ON " & _
             vbCrLf & " M.COD_MVA = DP.COD_MVA " & _
             vbCrLf & " WHERE " & _
             vbCrLf & " DP.COD_PRODUTO = '" & EscapaAspas(sCodProd) & "' AND " & _
             vbCrLf & " DP.COD_REGIME = '" & EscapaAspas(sRegime) & "' AND " & _
             vbCrLf & " DP.UF = '" & EscapaAspas(sUf) & "' " & vbCrLf

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds the store's sales-type (FLG_TIPO_OPERACAO 'V') fiscal operations, with classification
    ''' description, CFOP and PIS/COFINS rates. The result is assigned through the function name, so
    ''' the If below can extend it before the function returns.
    ''' </summary>
    Public Shared Function PesquisaOperacaoFiscal(ByVal sCodLoja As String, ByVal sOperacao As String) As String
        Try
            ' PIS and COFINS are joined on code and flag only. Unlike PesquisaDadosRemoto, UF is
            ' not part of the match.
            PesquisaOperacaoFiscal = "SELECT " & _
                                       vbCrLf & "      CL.DSC_CLASSIFICACAO, " & _
                                       vbCrLf & "      O.COD_SITUACAO," & _
                                       vbCrLf & "      O.COD_TRIBUTACAO," & _
                                       vbCrLf & "      O.COD_COFINS," & _
                                       vbCrLf & "      O.COD_PIS, O.COD_ORIGEM," & _
                                       vbCrLf & "      O.COD_COFINS," & _
                                       vbCrLf & "      CF.COD_CFOP, ISNULL(O.VLR_IPI,0) AS VLR_IPI," & _
                                       vbCrLf & "      ISNULL(C.PER_COFINS,0) AS PER_COFINS," & _
                                       vbCrLf & "      ISNULL(P.PER_PIS,0) AS PER_PIS," & _
                                       vbCrLf & "      ISNULL(O.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO" & _
                                       vbCrLf & "   FROM TB_OPERACAO_FISCAL O  (nolock)" & _
                                       vbCrLf & "   LEFT OUTER JOIN TB_CLASSIFICACAO CL " & _
                                       vbCrLf & "      ON  CL.COD_CLASSIFICACAO = O.COD_CLASSIFICACAO  " & _
                                       vbCrLf & "   LEFT OUTER JOIN TB_CFOP CF " & _
                                       vbCrLf & "      ON CF.IDE_CFOP  = O.IDE_CFOP " & _
                                       vbCrLf & "   LEFT OUTER JOIN TB_COFINS C " & _
                                       vbCrLf & "      ON C.COD_COFINS  = O.COD_COFINS " & _
                                       vbCrLf & "      AND C.FLAG_COFINS  = O.FLG_COFINS " & _
                                       vbCrLf & "   LEFT OUTER JOIN TB_PIS P " & _
                                       vbCrLf & "      ON P.COD_PIS  = O.COD_PIS " & _
                                       vbCrLf & "      AND P.FLAG_PIS  = O.FLG_PIS " & _
                                       vbCrLf & "   WHERE  O.COD_LOJA = '" & EscapaAspas(sCodLoja) & "' " & _
                                       vbCrLf & "      AND  O.FLG_TIPO_OPERACAO   ='V'"
            ' sOperacao "S" keeps only principal exit operations. Any other value, including empty
            ' or Nothing, selects entry operations ('E') with no principal filter. sOperacao is
            ' only compared here and is never placed in the SQL.
            If sOperacao = "S" Then
                PesquisaOperacaoFiscal = PesquisaOperacaoFiscal & "AND O.FLG_PRINCIPAL ='S' AND O.FLG_OPERACAO ='S' "

            Else
                PesquisaOperacaoFiscal = PesquisaOperacaoFiscal & "AND O.FLG_OPERACAO ='E'"
            End If

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a query for one product's descriptions, classification code and classification
    ''' description. It reads with NOLOCK, and a product with no classification still comes back
    ''' with a NULL description.
    ''' </summary>
    Public Shared Function PesquisaRemota(ByVal sCodProd As String) As String
        Return " SELECT  P.COD_PRODUTO,  P.DSC_PRODUTO,  P.DSC_TECNICO,  P.COD_CLASSIFICACAO,  CL.DSC_CLASSIFICACAO  FROM TB_PRODUTOS P (NOLOCK) LEFT OUTER JOIN TB_CLASSIFICACAO CL (NOLOCK) ON  CL.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO  WHERE  P.COD_PRODUTO = '" & EscapaAspas(sCodProd) & "'"
    End Function
    ''' <summary>
    ''' Returns an UPDATE that sets a product's classification and stamps DTA_ULT_ALTERACAO with the
    ''' server time. It affects every TB_PRODUTO_BASICO row with that code.
    ''' </summary>
    Public Shared Function ProdClass(ByVal sCodProd As String, ByVal sCodClas As String) As String
        Dim sSQL As String
        sSQL = " UPDATE TB_PRODUTO_BASICO SET " &
               " COD_CLASSIFICACAO = '" & EscapaAspas(sCodClas) & "', " &
               " DTA_ULT_ALTERACAO = GETDATE() " &
               " WHERE " &
               " COD_PRODUTO = '" & EscapaAspas(sCodProd) & "' " & vbCrLf
        Return sSQL
    End Function
    ''' <summary>
    ''' Lists every product code in the base table in ascending order, with no store filter.
    ''' </summary>
    Public Shared Function Produto() As String
        Return "SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO ORDER BY COD_PRODUTO"
    End Function
    ''' <summary>
    ''' Lists the store's products with STATUS_PRODUTO 'A', their sale price (0 when NULL) and
    ''' classification description.
    ''' </summary>
    Public Shared Function ProdutoAtivo(ByVal sCodLoja As String) As String
        Try
            ' The description falls back to DSC_TECNICO when DSC_PRODUTO is NULL. The ORDER BY
            ' still uses the raw PB.DSC_PRODUTO, so those rows sort first, because SQL Server
            ' places NULLs first in ascending order.
            Return " SELECT " &
                   " PE.COD_PRODUTO, " &
                   " ISNULL(PB.DSC_PRODUTO,PB.DSC_TECNICO) AS DSC_PRODUTO, " &
                   " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA, " &
                   " CL.DSC_CLASSIFICACAO " &
                   " FROM TB_PRODUTO_ESTOQUE PE " &
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON PB.COD_PRODUTO = PE.COD_PRODUTO " &
                   " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON " &
                   " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " &
                   " WHERE " &
                   " PE.COD_LOJA = '" & EscapaAspas(sCodLoja) & "' AND " &
                   " PE.STATUS_PRODUTO = 'A' " & _
             vbCrLf & " ORDER BY PB.DSC_PRODUTO " & _
             vbCrLf

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds a stock listing for a store from the selection in oSel. Demand columns are scaled by
    ''' oSel.dDias days, and only rows with nonzero stock are kept. Any exception, such as oSel
    ''' being Nothing, makes it return an empty string.
    ''' </summary>
    Public Shared Function ProdutosNaoVendido(ByVal oSel As Almevik.ProPublicas.PadraoSelecao, ByVal sLoja As String) As String
        Try
            ' oSel.dDias is written as a number literal. Replacing "," with "." keeps it valid SQL
            ' under cultures with a comma decimal separator, so 2,5 becomes 2.5. For example,
            ' dDias 30 and a daily calculated demand of 0.4 give QTA_DEMANDA_CALCULADA 12, while
            ' the _DIA columns keep the unscaled 0.4.
            ProdutosNaoVendido = " SELECT " & _
                     vbCrLf & " TB_PRODUTO_BASICO.COD_PRODUTO,  " & _
                     vbCrLf & " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
                     vbCrLf & " TB_PRODUTO_BASICO.COD_UNIDADE, " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.COD_LOJA,  ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM,  " & _
                     vbCrLf & " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & _
                     vbCrLf & " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,  " & _
                     vbCrLf & " TB_PRODUTO_BASICO.COD_FABRICANTE, " & _
                     vbCrLf & " TB_FABRICANTE.DSC_FANTASIA,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & oSel.dDias.ToString.Replace(",", ".") & ",0) AS QTA_DEMANDA_CALCULADA, " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & oSel.dDias.ToString.Replace(",", ".") & " ,0) AS QTA_DEMANDA_INFORMADA,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA ,0) AS QTA_DEMANDA_CALCULADA_DIA, " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA  ,0) AS QTA_DEMANDA_INFORMADA_DIA,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA,0) AS QTA_FALTA, " & _
                     vbCrLf & " TB_OPERACAO_FISCAL.COD_TRIBUTACAO,  " & _
                     vbCrLf & " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,   " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_ABCV,  " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,   " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_RANKV,  " & _
                     vbCrLf & " TB_PRODUTO_BASICO.COD_ATRIBUTO_1,  " & _
                     vbCrLf & " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & _
                     vbCrLf & " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & _
                     vbCrLf & " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_ABCQ,  " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_RANKQ,  " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_ABCV,  " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.CURVA_RANKV,  " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.STATUS_PRODUTO,'') AS STATUS_PRODUTO,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU,  " & _
                     vbCrLf & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.COD_LOJA, " & _
                     vbCrLf & oSel.dDias.ToString.Replace(",", ".") & " AS NRO_DIAS, " & _
                     vbCrLf & " (CASE WHEN TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA IS NOT NULL THEN DATEDIFF(DAY, TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA,GETDATE()) ELSE 0 END) AS NRO_DIAS_VENDA, " & _
                     vbCrLf & " (CASE WHEN TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA IS NOT NULL THEN DATEDIFF(DAY, TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA,GETDATE()) ELSE 0 END) AS NRO_DIAS_COMPRA " & _
                     vbCrLf & " FROM TB_PRODUTO_BASICO " & _
                     vbCrLf & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON  " & _
                     vbCrLf & " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & _
                     vbCrLf & " LEFT OUTER JOIN TB_ATRIBUTO_1 ON   " & _
                     vbCrLf & " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & _
                     vbCrLf & " LEFT OUTER JOIN TB_ATRIBUTO_2 ON   " & _
                     vbCrLf & " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & _
                     vbCrLf & " LEFT OUTER JOIN TB_FABRICANTE ON   " & _
                     vbCrLf & " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & _
                     vbCrLf & " LEFT OUTER JOIN TB_LINHA_PRODUTO ON   " & _
                     vbCrLf & " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & _
                     vbCrLf & " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
                     " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                     " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                     " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA "
            ' The movement join is added when either sale-date bound in oSel is set. No date
            ' condition is written in this method.
            If oSel.sVendaate <> String.Empty OrElse oSel.sVendade <> String.Empty Then
                ProdutosNaoVendido += " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON" & vbCrLf &
                                  " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO" & vbCrLf &
                                  " AND " &
                                  " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbCrLf

            End If
            ' With a promotion code, the WHERE keeps only products in that promotion, and only if
            ' the promotion is shared ('M') or linked to sLoja. The stock store is left as the
            ' @CODLOJA parameter rather than inlined, so whatever executes this text must supply a
            ' value for @CODLOJA.
            If oSel.sCodPromo <> String.Empty Then
                ProdutosNaoVendido &= " LEFT OUTER JOIN TB_PROMOCAO ON " & _
                                      vbCrLf & " TB_PROMOCAO.COD_PROMOCAO = '" & EscapaAspas(oSel.sCodPromo) & "' " & _
                                      vbCrLf & " LEFT OUTER JOIN TB_PROMO_LOJA ON " & _
                                      vbCrLf & " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & _
                                      " LEFT OUTER JOIN TB_PROMO_PRODUTO ON " & _
                                      vbCrLf & " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & _
                                      vbCrLf & " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & _
                                      vbCrLf & " WHERE " & _
                                      vbCrLf & " TB_PROMOCAO.COD_PROMOCAO = '" & EscapaAspas(oSel.sCodPromo) & "' AND " & _
                                      vbCrLf & " (TB_PROMOCAO.FLAG_SHARE = 'M' OR TB_PROMO_LOJA.COD_LOJA = '" & EscapaAspas(sLoja) & "' ) AND " & _
                                      vbCrLf & " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PROMO_PRODUTO.COD_PRODUTO AND " & _
                                      vbCrLf & " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbCrLf
            Else
                ' Without a promotion, the stock store is inlined from sLoja. Because the filter
                ' is on a left-joined table, products with no stock row in that store drop out.
                ProdutosNaoVendido &= vbCrLf &
                                      " WHERE " & _
                                      vbCrLf & " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & EscapaAspas(sLoja) & "' " & vbCrLf
            End If
            ' Both branches end with an open WHERE condition, so this AND always continues that
            ' clause. Rows with NULL or zero stock are excluded.
            ProdutosNaoVendido &= " AND ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) <> 0 "
            ' The finished text goes to RetornaSelecao together with oSel. Its return value is not
            ' used; the function returns whatever ProdutosNaoVendido holds after this call.
            Almevik.StringConexao.RetornaSelecao(ProdutosNaoVendido, oSel, False)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Lists a store's remote fiscal products with FLG_STATUS_REMOTO 'N'. It returns the same four
    ''' column names in the same order as ProdutoAtivo, with VALOR_VENDA fixed at 0, so both results
    ''' can be read the same way.
    ''' </summary>
    Public Shared Function ProdutoRemoto(ByVal sCodLoja As String) As String
        Dim sSql As String
        ' A missing product code or classification comes back as an empty string rather than NULL.
        ' The description falls back to DSC_TECNICO as in ProdutoAtivo.
        sSql = " SELECT " & _
             vbCrLf & " ISNULL(PFR.COD_PRODUTO,'') AS COD_PRODUTO, " & _
             vbCrLf & " ISNULL(PB.DSC_PRODUTO,PB.DSC_TECNICO) AS DSC_PRODUTO, " & _
             vbCrLf & " 0 AS VALOR_VENDA, " & _
             vbCrLf & " ISNULL(DSC_CLASSIFICACAO,'') AS DSC_CLASSIFICACAO " & _
             vbCrLf & " FROM TB_PRODUTO_FISCAL_REMOTO PFR (NOLOCK)" & _
             vbCrLf & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & _
             vbCrLf & " PB.COD_PRODUTO = PFR.COD_PRODUTO " & _
             vbCrLf & " WHERE " & _
             vbCrLf & " PFR.COD_LOJA = '" & EscapaAspas(sCodLoja) & "' AND " & _
             vbCrLf & " PFR.FLG_STATUS_REMOTO = 'N' " & _
             vbCrLf & " ORDER BY PB.DSC_PRODUTO " & _
             vbCrLf
        Return sSql
    End Function
    ''' <summary>
    ''' Prepares a value for use inside a single-quoted SQL literal by doubling each quote, so a'b
    ''' becomes a''b. Nothing becomes an empty string, so callers always get a usable literal. Every
    ''' caller-supplied string this class embeds in SQL passes through here.
    ''' </summary>
    Private Shared Function EscapaAspas(ByVal sValor As String) As String
        Return If(sValor, String.Empty).Replace("'", "''")
    End Function
End Class
