' Builds the T-SQL text for the quote expedition screen as shared functions that only return
' strings. The caller puts each string in a command's CommandText and runs it: PesquisaOrcamentos
' lists candidate quotes, SelectItensOrc loads one quote's items, Lote lists a product's stock by
' batch, Expedicao and NotasExpedicao feed the report and the invoice listing, and the three
' Update builders write back volumes, status, item quantities and the expedition flag. Values are
' embedded as literals through StringToSql or by doubling single quotes with Replace. The update
' builders end in a space or vbCrLf, so several can be concatenated and sent as one batch.
Imports Conexao
Imports Almevik.ClassEstrutura
Public Class ClassComando
    ''' <summary>
    ''' Builds the query for the item lines of one quote, identified by store, quote number and
    ''' quote date. The inner join with TB_PRODUTO drops any item whose product code has no product
    ''' row. Each row carries the item's own quantities, discounts, batch and values, plus the
    ''' product's technical and trade descriptions, so the caller can choose which description to
    ''' show. The number goes through StringToSql with 7 as its second argument, as every
    ''' quote-number filter in this class does.
    ''' </summary>
    Public Shared Function SelectItensOrc(ByVal sCODLOJA As String, ByVal sNro As String, ByVal sDta As String) As String
        Return "SELECT ITEM.COD_LOJA, " & _
                "ITEM.COD_PRODUTO, " & _
                "ITEM.NRO_ORCAMENTO, " & _
                "ITEM.DSC_PRODUTO, " & _
                "ITEM.QTD_PEDIDO, " & _
                "ITEM.QTD_ATENDIDO, " & _
                "ITEM.COD_VENDEDOR, " & _
                "ITEM.NRO_LOTE, " & _
                "ITEM.DTA_FABRICACAO, " & _
                "ITEM.DTA_VENCIMENTO, " & _
                "ITEM.PER_dESC_1, " & _
                "ITEM.PER_dESC_2, " & _
                "ITEM.PER_dESC_3, " & _
                "ITEM.VLR_DESC_1, " & _
                "ITEM.VLR_DESC_2, " & _
                "ITEM.VLR_DESC_3, " & _
                "ITEM.VLR_DESCONTO, " & _
                "ITEM.VLR_ITEM, " & _
                "ITEM.VLR_LIQUIDO, " & _
                "ITEM.DSC_OBSERVACAO_ITEM, " & _
                "ITEM.IDE_SEQFIS, " & _
                "ITEM.STS_ITEM_ORCAMENTO, " & _
                "PRO.COD_MERCADOLOGICO, " & _
                "PRO.DSC_TECNICO, " & _
                "PRO.DSC_FANTASIA " & _
                "FROM TB_ITENS_ORCAMENTO AS ITEM " & _
                "JOIN TB_PRODUTO AS PRO ON PRO.COD_PRODUTO = ITEM.COD_PRODUTO " & _
                "WHERE   ITEM.COD_LOJA         = " & StringToSql(sCODLOJA) & " AND " & _
                        "ITEM.NRO_ORCAMENTO    = " & StringToSql(sNro, 7) & " AND " & _
                        "ITEM.DTA_ORCAMENTO    = " & StringToSql(sDta)

    End Function
    ''' <summary>
    ''' Builds the per-batch stock query for one product in one store. The WHERE keeps only movement
    ''' rows whose entry minus exit is above zero, and only then are rows summed per product, batch
    ''' and dates, so QTD_ATENDIDO here is the sum of those positive balances. Example: rows of
    ''' batch L1 with 10 in/0 out and 5 in/2 out give 13, while a row with 3 in/3 out is filtered
    ''' out and adds nothing. Results come with the earliest expiry date first.
    ''' </summary>
    Public Shared Function Lote(ByVal sCODLOJA As String, ByVal sCod As String, ByVal sLote As String) As String
        ' The batch text is matched as a substring, with its single quotes doubled. An empty sLote
        ' gives LIKE '%%', which matches every non-null batch number; that is how the form lists
        ' all batches of a product. Only movement rows with COD_LOTE '1' are counted.
        Return "SELECT BX_EST.COD_PRODUTO, " & _
                "      BX_EST.NRO_LOTE, " & _
                "      SUM(BX_EST.QTD_ENTRADA - BX_EST.QTD_SAIDA) AS QTD_ATENDIDO, " & _
                "      BX_EST.DTA_FABRICACAO, " & _
                "      BX_EST.DTA_VENCIMENTO " & _
                "FROM   TB_BX_ESTOQUE AS BX_EST " & _
                "WHERE  BX_EST.COD_LOJA    =   " & StringToSql(sCODLOJA) & " AND " & _
                " BX_EST.COD_PRODUTO       =   " & StringToSql(sCod) & " AND " & _
                " BX_EST.NRO_LOTE LIKE '%" + Replace(sLote, "'", "''") + "%'      AND " & _
                " BX_EST.COD_LOTE          = " & StringToSql("1") & " AND " & _
                " (BX_EST.QTD_ENTRADA - BX_EST.QTD_SAIDA) > 0 " & _
                "GROUP BY BX_EST.COD_PRODUTO,BX_EST.NRO_LOTE, BX_EST.DTA_FABRICACAO,BX_EST.DTA_VENCIMENTO " & _
                " ORDER BY  BX_EST.DTA_VENCIMENTO"


    End Function

    ''' <summary>
    ''' Builds the quote search for one store. It is always restricted to FLG_SERVICO_ENTREGA 'V',
    ''' quote status 'A' and contract situation 'A'; the number and date filters are appended only
    ''' when given. The query starts from the items, so a quote with no items never appears. The
    ''' GROUP BY folds the item rows back to one row per quote. The user name comes from
    ''' ORC.COD_USUARIO, while COD_VENDEDOR is the dependent's seller.
    ''' </summary>
    Public Shared Function PesquisaOrcamentos(ByVal sCODLOJA As String, ByVal sNroOrc As String, ByVal sDtOrc As String, ByVal sFlgExp As String, ByVal sVIGOrc As String) As String
        Dim sSQL As String
        ' The inner joins with contract, dependent and system user drop any quote that lacks a
        ' matching row in one of them. NRO_PEDIDO is the authorization code converted to text.
        sSQL = "SELECT " & _
           "ITEM.COD_LOJA," & _
           "ITEM.NRO_ORCAMENTO, " & _
           "ITEM.DTA_ORCAMENTO, " & _
           "ITEM.DTA_VIGENCIA, " & _
           "ITEM.DTA_ENTREGA, " & _
           "CONVERT(VARCHAR, ORC.NRO_COD_AUTORIZACAO) AS NRO_PEDIDO, " & _
           "CON.NRO_CGCCPF, " & _
           "CON.NOME_FANTASIA, " & _
           "CON.COD_LOJA AS 'LOJA_CONTRATANTE', " & _
           "DEP.NOME_CONSUMIDOR, " & _
           "DEP.COD_DEPENDENTE, " & _
           "CON.COD_CONTRATO, " & _
           "DEP.COD_VENDEDOR, " & _
           "USR.DSC_USUARIO_SISTEMA, " & _
           "ORC.STS_ORCAMENTO, " & _
           "ORC.NRO_MESA, " & _
           "ORC.FLG_SERVICO_ENTREGA, " & _
           "ORC.DSC_OBSERVACAO " & _
           "FROM TB_ITENS_ORCAMENTO AS ITEM " & _
           "JOIN dbo.TB_ORCAMENTO AS ORC ON ITEM.COD_LOJA = ORC.COD_LOJA AND ITEM.NRO_ORCAMENTO = ORC.NRO_ORCAMENTO AND ITEM.DTA_ORCAMENTO = ORC.DTA_ORCAMENTO " & _
           "JOIN TB_CONTRATO_CLIENTE AS CON ON ORC.COD_LOJA = CON.COD_LOJA AND ORC.COD_CONTRATO = CON.COD_CONTRATO " & _
           "Join TB_DEPENDENTE_CONTRATO AS DEP ON DEP.COD_LOJA = ORC.COD_LOJA AND DEP.COD_CONTRATO = ORC.COD_CONTRATO And DEP.COD_DEPENDENTE = ORC.COD_DEPENDENTE " & _
           "JOIN Tb_Usuario_Sistema As USR On ORC.COD_USUARIO = USR.Cod_Usuario_Sistema " & _
           "WHERE ITEM.COD_LOJA         = " & StringToSql(sCODLOJA) & " AND " & _
                    "ORC.FLG_SERVICO_ENTREGA = " & StringToSql("V") & " AND " & _
                    "ORC.STS_ORCAMENTO IN (" & StringToSql("A") & ") AND " & _
                    "CON.STS_SITUACAO IN (" & StringToSql("A") & ")"

        ' With no number, every qualifying quote of the store is returned and the caller shows
        ' them for selection.
        If String.IsNullOrEmpty(sNroOrc) = False Then
            sSQL = sSQL & " AND ITEM.NRO_ORCAMENTO  =  " & StringToSql(sNroOrc, 7)
        End If
        ' The date is compared for equality with DTA_ORCAMENTO, so it must be in the text form
        ' StringToSql turns into a matching literal.
        If String.IsNullOrEmpty(sDtOrc) = False Then
            sSQL = sSQL & " AND ITEM.DTA_ORCAMENTO  = " & StringToSql(sDtOrc)
        End If

        ' The GROUP BY lists every selected column, the raw authorization code included, so any
        ' column added to the SELECT must be added here too or SQL Server rejects the query.
        sSQL = sSQL & " GROUP BY ITEM.COD_LOJA," & _
           "ITEM.NRO_ORCAMENTO, " & _
           "ITEM.DTA_ORCAMENTO, " & _
           "ITEM.DTA_VIGENCIA, " & _
           "ITEM.DTA_ENTREGA, " & _
           "ORC.NRO_COD_AUTORIZACAO, " & _
           "CON.NRO_CGCCPF, " & _
           "CON.NOME_FANTASIA, " & _
           "DEP.NOME_CONSUMIDOR, " & _
           "DEP.COD_DEPENDENTE, " & _
           "DEP.COD_VENDEDOR, " & _
           "USR.DSC_USUARIO_SISTEMA, " & _
           "ORC.STS_ORCAMENTO, " & _
           "CON.COD_CONTRATO, " & _
           "ORC.NRO_MESA,  " & _
           "ORC.FLG_SERVICO_ENTREGA, " & _
           "ORC.DSC_OBSERVACAO," & _
           "CON.COD_LOJA"

        Return sSQL
    End Function

    ''' <summary>
    ''' Builds the update that stores the four transport values read from dr and the given status on
    ''' one quote, matched by store, number and date. It matches only while the quote's status is
    ''' 'V' or 'C', so in any other status the statement changes no row. The weights are formatted
    ''' by FormatDec with two decimals and the volume count with none. tra_nvol is free text with
    ''' its single quotes doubled.
    ''' </summary>
    Public Shared Function UpdateOrc(ByVal sCodLoja As String, ByVal dr As DataRow, ByVal sSTS As String) As String
        Dim sSQL As String
        Dim sNRO As String

        ' The number is read as text from the row. The date is converted with CDate below, so dr
        ' must hold a DTA_ORCAMENTO value that converts to a Date.
        sNRO = dr("NRO_ORCAMENTO").ToString()

        sSQL = "UPDATE TB_ORCAMENTO SET " & _
               "tra_nvol = '" & Replace(dr("tra_nvol").ToString(), "'", "''") & "', " & _
               "tra_pesob = '" & FormatDec(dr("tra_pesob").ToString(), 2, True) & "', " & _
               "tra_pesol = '" & FormatDec(dr("tra_pesol").ToString(), 2, True) & "', " & _
               "tra_qvol = '" & FormatDec(dr("tra_qvol").ToString(), 0, True) & "', " & _
               "STS_ORCAMENTO = '" & sSTS & "' " & _
               "WHERE COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND NRO_ORCAMENTO = " + StringToSql(sNRO, 7) & "  AND DTA_ORCAMENTO = " + StringToSql(CDate(dr("DTA_ORCAMENTO"))) & " AND STS_ORCAMENTO IN ('V','C') "

        Return sSQL
    End Function

    ''' <summary>
    ''' Builds the update for one item row: quantities with iCasasQtd decimals, values and discount
    ''' amounts with iCasasVlr, percentages with StringToSql's default form, and batch and dates.
    ''' The row is matched on seven columns: store, number, date, description, sequence, product and
    ''' seller. If any of these differs from the stored row, nothing is updated and no error is
    ''' raised. The statement ends in vbCrLf, so GravaOrc can append one per grid row into a single
    ''' batch.
    ''' </summary>
    Public Shared Function UpdateOrcItem(ByVal Item As Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO) As String
        Dim sSQL As String = ""


        sSQL = "UPDATE TB_ITENS_ORCAMENTO " & _
               "SET QTD_PEDIDO = " & StringToSql(Item.dQTD_PEDIDO.ToString(), Almevik.ProPublicas.iCasasQtd) & " ," & _
                   "QTD_ATENDIDO = " & StringToSql(Item.dQTD_ATENDIDO.ToString(), Almevik.ProPublicas.iCasasQtd) & " ," & _
                   "PER_dESC_1 = " & StringToSql(Item.dPER_DESC_1.ToString()) & " ," & _
                   "PER_dESC_2 = " & StringToSql(Item.dPER_DESC_2.ToString()) & " ," & _
                   "PER_dESC_3 = " & StringToSql(Item.dPER_DESC_3.ToString()) & " ," & _
                   "VLR_DESC_1 = " & StringToSql(Item.dVLR_DESC_1.ToString(), Almevik.ProPublicas.iCasasVlr) & " ," & _
                   "VLR_DESC_2 = " & StringToSql(Item.dVLR_DESC_2.ToString(), Almevik.ProPublicas.iCasasVlr) & " ," & _
                   "VLR_DESC_3 = " & StringToSql(Item.dVLR_DESC_3.ToString(), Almevik.ProPublicas.iCasasVlr) & " ," & _
                   "VLR_DESCONTO = " & StringToSql(Item.dVLR_DESCONTO.ToString(), Almevik.ProPublicas.iCasasVlr) & " ," & _
                   "VLR_ITEM = " & StringToSql(Item.dVLR_ITEM.ToString(), Almevik.ProPublicas.iCasasVlr) & " ," & _
                   "VLR_LIQUIDO = " & StringToSql(Item.dVLR_LIQUIDO.ToString(), Almevik.ProPublicas.iCasasVlr) & " , " & _
                   "NRO_LOTE = " & StringToSql(Item.sNRO_LOTE) & ", " & _
                   "DTA_FABRICACAO = " & StringToSql(Item.sDTA_FABRICACAO) & ", " & _
                   "DTA_VENCIMENTO = " & StringToSql(Item.sDTA_VENCIMENTO) & " " & _
               "WHERE COD_LOJA = " & StringToSql(Item.sCOD_LOJA) & " AND " & _
                     "NRO_ORCAMENTO = " & StringToSql(Item.sNRO_ORCAMENTO, 7) & " AND " & _
                     "DTA_ORCAMENTO = " & StringToSql(Item.sDTA_ORCAMENTO) & " AND " & _
                     "DSC_PRODUTO = " & StringToSql(Item.sDSC_PRODUTO) & " AND " & _
                     "IDE_SEQFIS = " & StringToSql(Item.sIDE_SEQFIS) & " AND " & _
                     "COD_PRODUTO   = " & StringToSql(Item.sCOD_PRODUTO) & "   AND " & _
                     "COD_VENDEDOR  = " & StringToSql(Item.sCOD_VENDEDOR) & "   " & vbCrLf
        Return sSQL
    End Function

    ''' <summary>
    ''' Builds the update that sets FLG_EXPEDICAO of one quote to stp, matched by store, number and
    ''' date, with no status condition. The form calls it with "S" once the expedition report
    ''' closes.
    ''' </summary>
    Public Shared Function UpdateExpedicao(ByVal sCODLOJA As String, ByVal sNro As String, ByVal sDta As String, ByVal stp As String) As String
        Dim sSQL As String

        sSQL = "UPDATE TB_ORCAMENTO " & _
               "SET FLG_EXPEDICAO = " & StringToSql(stp) & " " & _
               "WHERE COD_LOJA = " & StringToSql(sCODLOJA) & " AND " & _
                     "NRO_ORCAMENTO = " & StringToSql(sNro, 7) & " AND " & _
                     "DTA_ORCAMENTO = " & StringToSql(sDta) & vbCrLf

        Return sSQL
    End Function

    ''' <summary>
    ''' Builds the report dataset: one row per item of the quote, joined with the quote header,
    ''' contract and dependent (including phones), city and neighbourhood names, the 'REL'
    ''' observation, the seller user, product and billing configuration, with all item columns
    ''' appended through ITEM.*. City, neighbourhood and observation are left joins and come back
    ''' NULL when absent. User, product and billing configuration are inner joins, so a missing one
    ''' drops the row. The seller name comes from DEP.COD_VENDEDOR.
    ''' </summary>
    Public Shared Function Expedicao(ByVal sNro As String, ByVal sDta As String, ByVal sCodLoja As String) As String
        Dim sSql As String
        ' SESSAO and LABORATORIO both depend on IDE_PROD_MEDICAMENTO. For example, 2 gives 'MARCA'
        ' and the manufacturer. 1 gives 'GENERICO' and the generic compound. NULL gives the
        ' store's department description of type 'V' whose code equals the product's
        ' COD_MERCADOLOGICO, and falls to the similar manufacturer. The DSC_TECNICO CASE turns
        ' NULL into an empty string.
        sSql = "SELECT tb_orcamento.nro_orcamento, " & _
                "tb_orcamento.dta_orcamento, " & _
                "tb_orcamento.dta_vigencia, " & _
                "tb_orcamento.dta_entrega, " & _
                "tb_orcamento.nro_carrinho, " & _
                "CONVERT(int, tb_orcamento.NRO_COD_AUTORIZACAO) AS NRO_COD_AUTORIZACAO, " & _
                "CON.COD_CLIENTE, " & _
                "DEP.NOME_CONSUMIDOR, " & _
                "CON.COD_CONTRATO, " & _
                "aux_bairro.dsc_bairro AS 'bairro', " & _
                "aux_cidade.dsc_municipio AS 'Municipio', " & _
                "DEP.NRO_DDD,  " & _
                "DEP.NRO_FONE, " & _
                "DEP.NRO_FONE_TRABALHO, " & _
                "DEP.NRO_CELULAR, " & _
                "USR.DSC_USUARIO_SISTEMA, " & _
                "OBS.DSC_OBSERVACAO AS 'OBSERVACAO', " & _
                "tb_orcamento.FLG_EXPEDICAO, " & _
                "tb_orcamento.tra_nvol, " & _
                "tb_orcamento.tra_pesob, " & _
                "tb_orcamento.tra_pesol, " & _
                "tb_orcamento.tra_qvol, " & _
                "CON.cod_configuracao_fatura, " & _
                "FAT.per_iof, " & _
                "FAT.dia_base_fat, " & _
                "FAT.dia_pagamento, " & _
                "FAT.cod_condicao_pagamento_padrao, " & _
                "FAT.MOD_EMISSAO_FAT, " & _
                "FAT.ANA_SERVICO, " & _
                "FAT.tip_repasse, " & _
                "USR.dsc_usuario_sistema, " & _
                "tb_orcamento.NRO_MESA, " & _
                "ITEM.COD_PRODUTO, " & _
                "CASE  WHEN ISNULL(PRO.DSC_TECNICO,'') = '' " & _
                    "Then '' " & _
                "Else  PRO.DSC_TECNICO " & _
                "END DSC_TECNICO, " & _
                "PRO.DSC_DETALHE, " & _
                "PRO.DSC_FANTASIA, " & _
                "CASE ISNULL(CONVERT(VARCHAR,PRO.IDE_PROD_MEDICAMENTO),'') WHEN '' " & _
                   "THEN (SELECT DEP.DSC_DEPTO FROM TB_DEPARTAMENTO DEP " & _
                                       "WHERE DEP.COD_LOJA         = " & StringToSql(sCodLoja) & " AND " & _
                                       "      DEP.TIP_FUNCIONARIO  = " & StringToSql("V") & " AND " & _
                                       "      DEP.COD_DEPTO        = PRO.COD_MERCADOLOGICO) " & _
                "When '1' Then 'GENERICO' " & _
                "When '2' Then 'MARCA' " & _
                "When '3' Then 'SIMILAR' " & _
                "ELSE '' " & _
                "END SESSAO, " & _
                 "ITEM.*, " & _
                "CASE " & _
                    "ISNULL(CONVERT(VARCHAR,PRO.IDE_PROD_MEDICAMENTO),'') " & _
                "WHEN '1' THEN " & _
                    "(ISNULL(PRO.DSC_GENERICO_COMPOSTO,'')) " & _
                "WHEN '2' THEN " & _
                    "(ISNULL(PRO.DSC_FABRICANTE,'')) " & _
                "ELSE " & _
                    "(ISNULL(PRO.DSC_FABRICANTE_SIMILAR,'')) " & _
                "END AS LABORATORIO " & _
            "FROM TB_ITENS_ORCAMENTO ITEM " & _
            "JOIN TB_ORCAMENTO ON tb_orcamento.cod_loja = ITEM.cod_loja AND tb_orcamento.nro_orcamento = ITEM.nro_orcamento AND tb_orcamento.dta_orcamento = ITEM.DTA_ORCAMENTO " & _
            "JOIN TB_CONTRATO_CLIENTE AS CON ON CON.COD_LOJA = tb_orcamento.COD_LOJA AND CON.COD_CONTRATO = tb_orcamento.COD_CONTRATO " & _
            "JOIN TB_DEPENDENTE_CONTRATO AS DEP ON DEP.COD_LOJA = tb_orcamento.COD_LOJA AND DEP.COD_CONTRATO = tb_orcamento.COD_CONTRATO AND DEP.COD_DEPENDENTE = tb_orcamento.COD_DEPENDENTE " & _
            "LEFT OUTER JOIN TB_AUXILIAR aux_cidade ON aux_cidade.cod_auxiliar = CON.cod_cidade AND aux_cidade.nom_tabela = 'TB_CIDADE' " & _
            "LEFT OUTER JOIN TB_AUXILIAR aux_bairro ON aux_bairro.cod_auxiliar = CON.cod_bairro AND aux_bairro.nom_tabela = 'TB_BAIRRO' " & _
            "LEFT JOIN dbo.TB_Observacao_Orcamento As obs ON obs.cod_loja = ITEM.cod_loja AND obs.nro_orcamento = ITEM.nro_orcamento AND obs.dta_orcamento = ITEM.dta_orcamento AND obs.idt_acesso_cas = 'REL' " & _
            "JOIN TB_USUARIO_SISTEMA AS USR ON USR.cod_usuario_sistema = DEP.COD_VENDEDOR " & _
            "JOIN TB_PRODUTO AS PRO ON ITEM.cod_produto = PRO.cod_produto " & _
            "JOIN Tb_Configuracao_Fatura As fat On fat.cod_loja = ITEM.cod_loja And fat.cod_configuracao = CON.cod_configuracao_fatura " & _
            "WHERE ITEM.cod_loja    = " & StringToSql(sCodLoja) & " And " & _
                    "tb_orcamento.nro_orcamento     = " & StringToSql(sNro, 7) & " AND " & _
                    "tb_orcamento.dta_orcamento     = " & StringToSql(sDta)

        Return sSql
    End Function

    ''' <summary>
    ''' Builds the listing of invoice items issued for one quote. The chain runs from the service
    ''' record that carries the quote's store, number and date, through its NRO_ATENDIMENTO to the
    ''' output invoice in the same store, and then to that invoice's items by store, emission date,
    ''' number and series. It returns one row per invoice item, with the product's trade
    ''' description.
    ''' </summary>
    Public Shared Function NotasExpedicao(ByVal sNro As String, ByVal sDta As String, ByVal sCodLoja As String) As String
        Dim sSql As String

        ' Every join is inner, so a quote with no service record, an invoice with no items, or an
        ' item whose product is missing from tb_produto yields no row.
        sSql = "SELECT NVS.COD_NOVO_PDV, " & _
                "       NFS.DTA_EMISSAO, " & _
                "       NFS.DTA_SAIDA_REAL, " & _
                "       NVS.NRO_CONTRATO, " & _
                "       NFS.NRO_NOTA, " & _
                "       NFS.SER_NOTA, " & _
                "       ITEN.IDE_SEQFIS, " & _
                "       PRO.DSC_FANTASIA, " & _
                "       ITEN.COD_PRODUTO, " & _
                "       ITEN.QTD_PEDIDO, " & _
                "       ITEN.QTD_ATENDIDO, " & _
                "       ITEN.VLR_ITEM, " & _
                "       ITEN.VLR_LIQUIDO, " & _
                "       ITEN.VLR_DESC_1, " & _
                "       ITEN.VLR_DESC_2, " & _
                "       ITEN.VLR_DESC_3, " & _
                "       ITEN.NRO_LOTE, " & _
                "       ITEN.DTA_FABRICACAO, " & _
                "       ITEN.DTA_VENCIMENTO " & _
                "FROM dbo.TB_NOTA_SAIDA NFS " & _
                "JOIN dbo.TB_NOVO_ATENDIMENTO_SINISTRO   NVS  ON NVS.COD_LOJA		 =	NFS.COD_LOJA			AND " & _
                "                                                NVS.NRO_ATENDIMENTO =	NFS.NRO_ATENDIMENTO	 " & _
                "JOIN TB_ITENS_NOTA_SAIDA                ITEN ON  ITEN.COD_LOJA		 =	NFS.COD_LOJA			AND " & _
                "																ITEN.DTA_EMISSAO		= NFS.DTA_EMISSAO	AND " & _
                "																ITEN.NRO_NOTA			= NFS.NRO_NOTA		AND " & _
                "																ITEN.SER_NOTA			= NFS.SER_NOTA 		   " & _
                "JOIN tb_produto PRO ON PRO.cod_produto = ITEN.cod_produto " & _
                "WHERE NVS.NRO_ORCAMENTO = " & StringToSql(sNro, 7) & " AND " & _
                        "NVS.DTA_ORCAMENTO = " & StringToSql(sDta) & " AND " & _
                        "NVS.COD_LOJA = " + StringToSql(sCodLoja)

        Return sSql
    End Function

End Class
