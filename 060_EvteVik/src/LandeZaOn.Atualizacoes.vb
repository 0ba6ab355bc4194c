' Builds T-SQL statements as strings for a store, product, pricing and tax database; no function
' here runs them, the caller executes each returned text. Values that go straight into the text
' pass through EscaparTexto when they are strings and through ToString with commas turned into
' dots when they are decimals. Other statements leave named @ parameters for the caller to bind,
' and many of those names end in the sVal suffix so that several copies can sit in one batch
' without clashing. Several statements pair up: SelectPreco finds price entries that UpdatePreco
' then applies and marks done, and UpdateInativo sets the flags that SelectInativo and
' SelectInativoLimpeza count.
Partial Public Class LandeZaOn

    ''' <summary>
    ''' Returns one row with column QTD, the number of remote fiscal rows for the store still at
    ''' FLG_STATUS_REMOTO 'N'. With no such rows, COUNT yields 0 rather than no row.
    ''' </summary>
    Public Shared Function ProdutoRemotoCount(sCodLoja As String) As String
        Dim sSql As String = ""

        sSql = _
            " SELECT " & vbCrLf & _
            " COUNT(*) AS QTD " & vbCrLf & _
            " FROM TB_PRODUTO_FISCAL_REMOTO PFR " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " PFR.COD_LOJA = '" & EscaparTexto(sCodLoja) & "' AND " & vbCrLf & _
            " PFR.FLG_STATUS_REMOTO = 'N' " & vbCrLf
        Return sSql

    End Function

    Public Shared Function RemotoLoja() As String
        Dim sSql As String = ""

        sSql = _
            " SELECT " & vbCrLf & _
            " NRO_CNPJ " & vbCrLf & _
            " FROM TB_CLIENTE " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " NRO_CNPJ = @NROCNPJ " & vbCrLf

        Return sSql
    End Function

    ''' <summary>
    ''' Lists the products of one store with stock quantity and store name, ordered by description.
    ''' ISNULL supplies 1 for a missing package quantity and 0 for missing stock.
    ''' </summary>
    Public Shared Function SelectEstoque(scodloja As String) As String

        Dim sSql As String = ""

        sSql = " SELECT " & vbCrLf & _
               " PB.COD_PRODUTO, " & vbCrLf & _
               " PB.DSC_PRODUTO, " & vbCrLf & _
               " PE.COD_LOJA, " & vbCrLf & _
               " ISNULL(PE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf & _
               " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
               " E.DSC_LOJA " & vbCrLf & _
               " FROM TB_PRODUTO_BASICO PB (NOLOCK) " & vbCrLf & _
               " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
               " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
               " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf & _
               " E.COD_LOJA = PE.COD_LOJA " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " ISNULL(PE.STATUS_PRODUTO,'A') = 'A' AND " & vbCrLf & _
               " PE.COD_LOJA = '" & EscaparTexto(scodloja) & "' " & vbCrLf & _
               " ORDER BY PB.DSC_PRODUTO "

        Return sSql

    End Function


    ''' <summary>
    ''' Returns the code of every store in TB_EMPRESAS.
    ''' </summary>
    Public Shared Function SelectLojas() As String

        Dim sSql As String = ""

        sSql = " SELECT " & vbCrLf & _
               " COD_LOJA " & vbCrLf & _
               " FROM TB_EMPRESAS "
        Return sSql

    End Function

    ''' <summary>
    ''' Finds product codes marked as excluded in as many stock rows as there are stores. VB names
    ''' ignore case, so SSql and sSql are the same variable.
    ''' </summary>
    Public Shared Function SelectInativo() As String
        Dim SSql As String = ""

        sSql = _
            " SELECT " & vbCrLf & _
            " COD_PRODUTO, " & vbCrLf & _
            " COUNT(*) " & vbCrLf & _
            " FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " FLG_EXCLUSAO = 'S' AND " & vbCrLf & _
            " STATUS_PRODUTO = 'E' " & vbCrLf & _
            " GROUP BY COD_PRODUTO " & vbCrLf & _
            " HAVING COUNT(*) = (SELECT COUNT(*) FROM TB_EMPRESAS) " & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Same test as SelectInativo, with the description added and the result sorted by it. It is
    ''' built by appending one line at a time.
    ''' </summary>
    Public Shared Function SelectInativoLimpeza() As String
        Dim sSql As String = ""

        sSql &= " select " & vbCrLf
        sSql &= "       pr2.cod_produto, " & vbCrLf
        sSql &= "       pr1.dsc_produto, " & vbCrLf
        sSql &= "       count(*) " & vbCrLf
        sSql &= "    from " & vbCrLf
        sSql &= "       tb_produto_estoque pr2 with (nolock) " & vbCrLf
        ' A left join, so an excluded product missing from TB_PRODUTO_BASICO still appears, with a
        ' null description.
        sSql &= "    left outer join " & vbCrLf
        sSql &= "       tb_produto_basico pr1 with(nolock) on " & vbCrLf
        sSql &= "          pr2.cod_produto = pr1.cod_produto " & vbCrLf
        sSql &= "    where " & vbCrLf
        sSql &= "       pr2.flg_exclusao = 'S' and " & vbCrLf
        sSql &= "       pr2.status_produto = 'E' " & vbCrLf
        sSql &= "    group by " & vbCrLf
        ' The description is grouped along with the code. It comes from the same product row, so
        ' it does not split a code's count.
        sSql &= "       pr2.cod_produto, pr1.dsc_produto " & vbCrLf
        sSql &= "    having " & vbCrLf
        ' The store count is read at run time, so adding a store raises the threshold, and
        ' products flagged in every old store stop qualifying.
        sSql &= "       count(*) = (select count(*) from tb_empresas with(nolock)) " & vbCrLf
        sSql &= " order by " & vbCrLf
        sSql &= "       pr1.dsc_produto " & vbCrLf
        sSql &= " " & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Returns one row with two counts for a store, fiscal flag and change date: NOK counts remote
    ''' rows still at status 'N', and OK counts those at 'S'. Both count only operation 'S'.
    ''' </summary>
    Public Shared Function SelectItens(sLoja As String, sFlgfiscal As String, sData As String) As String
        Dim sSql As String = ""
        Try

            sSql = _
                " SELECT " & vbCrLf & _
                " ISNULL((SELECT COUNT(*) " & vbCrLf & _
                "            FROM TB_PRODUTO_FISCAL_REMOTO" & vbCrLf & _
                "         WHERE FLG_STATUS_REMOTO='N'AND COD_LOJA='" & EscaparTexto(sLoja) & "' AND " & vbCrLf & _
                "               FLG_FISCAL='" & EscaparTexto(sFlgfiscal) & "' AND FLG_OPERACAO='S'AND" & vbCrLf & _
                "               DTA_ULT_ALTERACAO >='" & EscaparTexto(sData) & "'),0) AS NOK," & vbCrLf & _
                " ISNULL((SELECT COUNT(*) " & vbCrLf & _
                "            FROM TB_PRODUTO_FISCAL_REMOTO" & vbCrLf & _
                "         WHERE FLG_STATUS_REMOTO='S' AND COD_LOJA='" & EscaparTexto(sLoja) & "' AND" & vbCrLf & _
                "               FLG_FISCAL='" & EscaparTexto(sFlgfiscal) & "' AND FLG_OPERACAO='S' AND" & vbCrLf & _
                "               DTA_ULT_ALTERACAO >='" & EscaparTexto(sData) & "'),0) AS OK" & vbCrLf

        Catch excErr As Exception
            ' On any exception the caller receives an empty string instead of SQL and must treat
            ' that as a failure.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Sums sales per seller for one store and date range. Every money column is rounded to
    ''' DECIMAL(12, iCasaVlr). Example: iCasaVlr = 2 gives DECIMAL(12,2), which keeps two decimals
    ''' and at most 10 integer digits.
    ''' </summary>
    Public Shared Function SelectPerformace(sCodLoja As String, sDtInicio As String, sDtFinal As String, iCasaVlr As Integer) As String
        Dim sSql As String = ""

        sSql = _
            " SELECT" & vbCrLf & _
            " U.COD_USUARIO_SISTEMA," & vbCrLf & _
            " U.DSC_USUARIO_SISTEMA," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( ISNULL(I.VLR_ITEM,0) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END) )) AS VLR_ITEM," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( ISNULL(I.VLR_LIQUIDO,0) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END) )) AS VLR_LIQUIDO," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( (ISNULL(I.VLR_PMU,0)  * ISNULL(I.QTD_PEDIDO,0)) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END) )) AS VLR_PMU," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( (((ISNULL(VLR_COMPRA,0) / ISNULL(I.QTD_EMBALAGEM,1))  * ISNULL(I.QTD_PEDIDO,0) ) - ((PE.PER_MARGEM * (I.VLR_COMPRA / ISNULL(I.QTD_EMBALAGEM,1))) / 100)))) AS VLR_MARGEM," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( ((ISNULL(I.VLR_COMPRA,0)  / ISNULL(I.QTD_EMBALAGEM,1))  * ISNULL(I.QTD_PEDIDO,0) ) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END) )) AS VLR_COMPRA," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( ((ISNULL(PE.VALOR_COMPRA,0) / ISNULL(PE.QTA_EMBALAGEM,1)) * ISNULL(I.QTD_PEDIDO,0)) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END) )) AS VALOR_COMPRA," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( ISNULL(PE.VALOR_VENDA,0) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END) )) AS VALOR_VENDA," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),SUM( ISNULL(PE.VALOR_PMU,0) / ISNULL(PE.QTA_EMBALAGEM,1)  )) AS VALOR_PMU," & vbCrLf & _
            " CONVERT(DECIMAL(12," & CStr(iCasaVlr) & "),(SUM(ISNULL(I.VLR_LIQUIDO,0) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END)) - SUM((ISNULL(I.VLR_PMU,0)  * ISNULL(I.QTD_PEDIDO,0)) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END)))) AS VLR_LUCRO" & vbCrLf & _
            " FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)" & vbCrLf & _
            " LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON" & vbCrLf & _
            " U.COD_USUARIO_SISTEMA = I.COD_VENDEDOR" & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON" & vbCrLf & _
            " PB.COD_PRODUTO = I.COD_PRODUTO" & vbCrLf & _
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf & _
            " PE.COD_PRODUTO = I.COD_PRODUTO AND" & vbCrLf & _
            " PE.COD_LOJA = I.COD_LOJA" & vbCrLf & _
            " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON " & vbCrLf & _
            " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbCrLf & _
            " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbCrLf & _
            " V.COD_LOJA = I.COD_LOJA " & vbCrLf & _
            " WHERE" & vbCrLf & _
            " I.COD_LOJA = '" & EscaparTexto(sCodLoja) & "' AND" & vbCrLf & _
            " I.DTA_MOVIMENTACAO >= '" & EscaparTexto(sDtInicio) & "' AND" & vbCrLf & _
            " I.DTA_MOVIMENTACAO <= '" & EscaparTexto(sDtFinal) & "' and" & vbCrLf & _
            " I.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf & _
            " I.STS_ITEM_MOVIMENTACAO NOT IN ('C') AND " & vbCrLf & _
            " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbCrLf & _
            " GROUP BY U.COD_USUARIO_SISTEMA, U.DSC_USUARIO_SISTEMA" & vbCrLf & _
            " HAVING SUM( ISNULL(I.VLR_LIQUIDO,0) * (CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN -1 ELSE 1 END)) > 0 " & vbCrLf & _
            " ORDER BY U.DSC_USUARIO_SISTEMA" & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Lists price entries for a store that are due, meaning their validity date is on or before
    ''' sDtaVal, and not yet applied, meaning DTA_ATUALIZACAO is null. The oldest come first, so
    ''' when they are applied in order, later entries overwrite earlier ones.
    ''' </summary>
    Public Shared Function SelectPreco(sLoja As String, sDtaVal As String) As String
        Dim sSql As String = ""

        sSql = _
            " SELECT " & vbCrLf & _
            " COD_LOJA,  " & vbCrLf & _
            " COD_PRODUTO, " & vbCrLf & _
            " DTA_VALIDADE, " & vbCrLf & _
            " DSC_PRODUTO, " & vbCrLf & _
            " ISNULL(QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, " & vbCrLf & _
            " ISNULL(VLR_COMPRA,0) AS VLR_COMPRA, " & vbCrLf & _
            " ISNULL(PER_MARGEM,1) AS PER_MARGEM, " & vbCrLf & _
            " ISNULL(VLR_VENDA, 0) AS VLR_VENDA, " & vbCrLf & _
            " FLG_PRECO, " & vbCrLf & _
            " FLG_VALOR, " & vbCrLf & _
            " COD_USUARIO " & vbCrLf & _
            " FROM TB_PRECO " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " COD_LOJA = '" & EscaparTexto(sLoja) & "' AND " & vbCrLf & _
            " CONVERT(VARCHAR,DTA_VALIDADE,112)  <= '" & EscaparTexto(sDtaVal) & "' AND " & vbCrLf & _
            " DTA_ATUALIZACAO IS NULL " & vbCrLf & _
            " ORDER BY DTA_VALIDADE " & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Reads the store's rows from TB_PRODUTO_AUXILIAR ordered by description, with 0 in place of a
    ''' missing stock, sold quantity or tax rate.
    ''' </summary>
    Public Shared Function SelectProdAux(sCodLoja As String) As String

        Dim sSql As String = ""

        sSql = _
            " SELECT" & vbCrLf & _
            " COD_PRODUTO," & vbCrLf & _
            " DSC_PRODUTO," & vbCrLf & _
            " COD_LOJA," & vbCrLf & _
            " ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE," & vbCrLf & _
            " DSC_CEST," & vbCrLf & _
            " DSC_CLASSIFICACAO," & vbCrLf & _
            " ISNULL(QTA_VENDIDO,0) AS QTA_VENDIDO," & vbCrLf & _
            " COD_SITUACAO," & vbCrLf & _
            " COD_TRIBUTACAO," & vbCrLf & _
            " ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO" & vbCrLf & _
            " FROM TB_PRODUTO_AUXILIAR" & vbCrLf & _
            " WHERE" & vbCrLf & _
            " COD_LOJA = '" & EscaparTexto(sCodLoja) & "'" & vbCrLf & _
            " ORDER BY DSC_PRODUTO" & vbCrLf

        Return sSql


    End Function

    ''' <summary>
    ''' Lists the user tables of the database the connection points at, by name.
    ''' </summary>
    Public Shared Function SelectTabelasBD() As String
        Dim sSql As String = ""

        sSql = "select name from sys.tables order by name"

        Return sSql

    End Function

    ''' <summary>
    ''' Marks one product as excluded in one store: status 'E', exclusion flag 'S', change time now.
    ''' These are the values SelectInativo and SelectInativoLimpeza look for.
    ''' </summary>
    Public Shared Function UpdateInativo(sProduto As String) As String

        Dim sSql As String = ""

        sSql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
               " STATUS_PRODUTO = 'E'," & vbCrLf & _
               " FLG_EXCLUSAO = 'S', " & vbCrLf & _
               " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_PRODUTO = '" & EscaparTexto(sProduto) & "' AND " & vbCrLf & _
               " COD_LOJA = @CODLOJA " & vbCrLf

        Return sSql

    End Function

    Public Shared Function UpdateOperacaoFiscal(sVal As String) As String

        ' T-SQL rejects declaring the same variable twice in one batch, so two blocks with the
        ' same sVal cannot be concatenated.
        Dim sSql As String = "DECLARE @FLGPRINC" & sVal & " VARCHAR(1) " & vbCrLf

        ' When the incoming flag is 'S', every operation of this store and classification is first
        ' set to 'N'. The next statement then gives 'S' back to the matched row, leaving it as the
        ' principal one.
        sSql &= " IF (@FLAGPRINCIPAL" & sVal & " = 'S') " & vbCrLf _
               & " BEGIN " & vbCrLf _
               & vbTab & vbTab & "SELECT @FLGPRINC" & sVal & " = 'S' " _
               & " " & vbCrLf _
               & "    UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf _
               & "           FLG_PRINCIPAL = 'N', " & vbCrLf _
               & "           DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf _
               & "           WHERE " & vbCrLf _
               & "           COD_LOJA = @CODLOJA AND " & vbCrLf _
               & "           COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " " & vbCrLf _
               & " END " & vbCrLf _
               & " ELSE " & vbCrLf _
               & " BEGIN" & vbTab & " " & vbCrLf _
               & vbTab & " SELECT @FLGPRINC" & sVal & " = 'N' " & vbCrLf _
               & " END " & vbCrLf

        ' This must run after the clearing step; in the reverse order, the clearing would
        ' overwrite the 'S' just set. The row is found by the parameters ending in ANT, so the
        ' caller passes the row's current operation, type and CPF/CNPJ flags.
        sSql &= " UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf _
          & " FLG_PRINCIPAL = @FLGPRINC" & sVal & vbCrLf _
          & " WHERE " & _
          " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " & _
          " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " & _
          " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " & _
          " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " & _
          " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " & _
          " COD_LOJA = @CODLOJA " & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Applies a price to one store's product and, in the same batch, marks the matching TB_PRECO
    ''' entry as applied. The result is meant for rows returned by SelectPreco.
    ''' </summary>
    Public Shared Function UpdatePreco(dCompra As Decimal, dVenda As Decimal, dEmbalagem As Decimal, dMargem As Decimal, sCodLoja As String, sCodProd As String, sDtaVal As String) As String
        Dim strSql As String = ""

        strSql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
               " VALOR_VENDA_ANTERIOR = CASE WHEN VALOR_VENDA <> " & dVenda.ToString.Replace(",", ".") & " THEN VALOR_VENDA ELSE VALOR_VENDA_ANTERIOR END, " & vbCrLf & _
               " DTA_ALTERACAO_VENDA = CASE WHEN VALOR_VENDA <> " & dVenda.ToString.Replace(",", ".") & " THEN GETDATE() ELSE DTA_ALTERACAO_VENDA END, " & vbCrLf & _
               " VALOR_COMPRA = " & dCompra.ToString.Replace(",", ".") & " , " & vbCrLf & _
               " VALOR_VENDA = " & dVenda.ToString.Replace(",", ".") & " ,  " & vbCrLf & _
               " PER_MARGEM = " & dMargem.ToString.Replace(",", ".") & ",  " & vbCrLf & _
               " QTA_EMBALAGEM = " & dEmbalagem.ToString.Replace(",", ".") & ", " & vbCrLf & _
               " DTA_ULT_ALTERACAO = GETDATE()  " & vbCrLf & _
               " WHERE  " & vbCrLf & _
               " COD_LOJA = '" & EscaparTexto(sCodLoja) & "' AND  " & vbCrLf & _
               " COD_PRODUTO = '" & EscaparTexto(sCodProd) & "' " & _
               "  " & vbCrLf

        ' Only the entry whose validity date, formatted with style 112, equals sDtaVal is stamped.
        ' sDtaVal must therefore use the same eight-digit form as in SelectPreco.
        strSql &= " UPDATE TB_PRECO SET " & vbCrLf & _
                   " DTA_ATUALIZACAO = GETDATE() " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_LOJA = '" & EscaparTexto(sCodLoja) & "' AND " & vbCrLf & _
                   " COD_PRODUTO = '" & EscaparTexto(sCodProd) & "' AND " & vbCrLf & _
                   " CONVERT(VARCHAR,DTA_VALIDADE,112) = '" & EscaparTexto(sDtaVal) & "' " & vbCrLf


        Return strSql

    End Function

    Public Shared Function UpdateProdutoBasico(sVal As String, sCodGrupo As String) As String
        Dim sSql As String = ""
        Try

            sSql = " UPDATE TB_PRODUTO_BASICO SET " & vbCrLf & _
                "    COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & "," & vbCrLf & _
                "    DSC_CEST = @DSCCEST" & sVal & "," & vbCrLf & _
                "    DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf

            ' The group column is added only for a non-empty sCodGrupo. Only then must
            ' @CODGRUPOPRODUTO plus sVal be bound. The leading comma is needed because the line
            ' before it ends without one.
            If Not sCodGrupo Is Nothing AndAlso sCodGrupo <> String.Empty Then
                sSql &= " ,COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO" & sVal & vbCrLf
            End If

            sSql &= " WHERE " & vbCrLf & _
                   " COD_PRODUTO = @CODPRODUTO" & sVal & " " & vbCrLf

        Catch excErr As Exception
            ' Any exception leaves an empty string for the caller to detect.
            sSql = String.Empty
        End Try
        Return sSql

    End Function


    ''' <summary>
    ''' Same as the two-argument overload, except that bZero lets the product be matched by its
    ''' zero-padded code.
    ''' </summary>
    Public Shared Function UpdateProdutoBasico(ByVal sVal As String, ByVal sCodGrupo As String, ByVal bZero As Boolean, ByVal iTamanho As Integer) As String
        Dim sSql As String = ""
        Try

            sSql = " UPDATE TB_PRODUTO_BASICO SET " & vbCrLf & _
                "    COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & "," & vbCrLf & _
                "    DSC_CEST = @DSCCEST" & sVal & "," & vbCrLf & _
                "    DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf

            If Not sCodGrupo Is Nothing AndAlso sCodGrupo <> String.Empty Then
                sSql &= " ,COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO" & sVal & vbCrLf
            End If

            If bZero = False Then
                sSql &= " WHERE " & vbCrLf & " COD_PRODUTO = @CODPRODUTO" & sVal & " " & vbCrLf
            Else
                ' Example: iTamanho 6 and COD_PRODUTO '123' give REPLICATE('0',3) + '123' =
                ' '000123', so the bound parameter must already be padded to 6. A code longer than
                ' iTamanho makes REPLICATE return NULL, and that row never matches.
                sSql &= " WHERE " & vbCrLf & _
                       " (REPLICATE('0'," & CStr(iTamanho) & " - LEN(COD_PRODUTO)) + COD_PRODUTO) = @CODPRODUTO" & sVal & " " & vbCrLf
            End If

        Catch excErr As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Sets the stock quantity of one product in one store. Both keys are escaped literals, and the
    ''' quantity is written with a dot as its decimal separator.
    ''' </summary>
    Public Shared Function UpdateProdEstoq(sCodLoja As String, sCodProd As String, dQtdEst As Decimal) As String
        Dim sSql As String = ""

        sSql = _
            " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
            " QTA_ESTOQUE = " & dQtdEst.ToString.Replace(",", ".") & "," & vbCrLf & _
            " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
            " WHERE " & vbCrLf & _
            " COD_PRODUTO = '" & EscaparTexto(sCodProd) & "' AND " & vbCrLf & _
            " COD_LOJA = '" & EscaparTexto(sCodLoja) & "' " & vbCrLf

        Return sSql

    End Function
    Public Shared Function UpdateProdutoEstoque(sVal As String) As String
        Dim sSql As String = ""
        Try
            sSql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_PRODUTO = @CODPRODUTO" & sVal & " AND " & vbCrLf & _
                   " COD_LOJA = @CODLOJA " & vbCrLf
        Catch excErr As Exception
            sSql = String.Empty
        End Try
        Return sSql

    End Function


    ''' <summary>
    ''' Overwrites all fiscal columns of one remote product row from parameters suffixed with sVal,
    ''' including the reduction, ST reduction and exempted rate. The row is found by store, product,
    ''' fiscal flag and operation.
    ''' </summary>
    Public Shared Function UpdateProdutoRemoto(sVal As String, sCodGrupo As String) As String
        Dim sSql As String = ""
        Try

            sSql = "" & _
            "  UPDATE TB_PRODUTO_FISCAL_REMOTO SET " & vbCrLf & _
            "     FLG_STATUS_REMOTO=@FLGSTATUSREMOTO" & sVal & " ," & vbCrLf & _
            "     DSC_CLASSIFICACAO=@DSCCLASSIFICACAO" & sVal & " ," & vbCrLf & _
            "     COD_CFOP=@CODCFOP" & sVal & " ," & vbCrLf & _
            "     COD_TRIBUTACAO=@CODTRIBUTACAO" & sVal & " ," & vbCrLf & _
            "     COD_SITUACAO=@CODSITUACAO" & sVal & " ," & vbCrLf & _
            "     COD_ORIGEM=@CODORIGEM" & sVal & " ," & vbCrLf & _
            "     PER_TRIBUTACAO=@PERTRIBUTACAO" & sVal & " ," & vbCrLf & _
            "     PER_SITUACAO=@PERSITUACAO" & sVal & " ," & vbCrLf & _
            "     PER_REDUCAO=@PERREDUCAO" & sVal & " ," & vbCrLf & _
            "     PER_REDUCAOST=@PERREDUCAOST" & sVal & " ," & vbCrLf & _
            "     PER_MVA=@PERMVA" & sVal & " ," & vbCrLf & _
            "     VLR_PER_IPI=@VLRIPI" & sVal & " ," & vbCrLf & _
            "     COD_PIS=@CODPIS" & sVal & " ," & vbCrLf & _
            "     PER_PIS=@PERPIS" & sVal & " ," & vbCrLf & _
            "     COD_COFINS=@CODCOFINS" & sVal & " ," & vbCrLf & _
            "     PER_COFINS=@PERCOFINS" & sVal & " ," & vbCrLf & _
            "     DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
            "     PER_DESONERADO = @PERDESONERADO" & sVal & vbCrLf
            ' In VB a Nothing string compares equal to String.Empty, so Nothing also skips the
            ' group column.
            If sCodGrupo <> String.Empty Then
                sSql &= " ,COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO" & sVal & vbCrLf
            End If

            sSql &= "" & _
            "  WHERE " & vbCrLf & _
            "     COD_LOJA=@CODLOJA AND " & vbCrLf & _
            "     COD_PRODUTO=@CODPRODUTO" & sVal & "  AND" & vbCrLf & _
            "     FLG_FISCAL=@FLGFISCAL" & sVal & "  AND " & vbCrLf & _
            "     FLG_OPERACAO=@FLGOPERACAO" & sVal & " " & vbCrLf

        Catch excErr As Exception
            sSql = String.Empty
        End Try
        Return sSql

    End Function
    ''' <summary>
    ''' A variant that leaves out PER_REDUCAO, PER_REDUCAOST and PER_DESONERADO and can match
    ''' zero-padded product codes like the second UpdateProdutoBasico.
    ''' </summary>
    Public Shared Function UpdateProdutoRemoto(sVal As String, sCodGrupo As String, bZero As Boolean, iTamanho As Integer) As String
        Dim sSql As String = ""
        Try

            sSql = _
            "  UPDATE TB_PRODUTO_FISCAL_REMOTO SET " & vbCrLf & _
            "     FLG_STATUS_REMOTO=@FLGSTATUSREMOTO" & sVal & " ," & vbCrLf & _
            "     DSC_CLASSIFICACAO=@DSCCLASSIFICACAO" & sVal & " ," & vbCrLf & _
            "     COD_CFOP=@CODCFOP" & sVal & " ," & vbCrLf & _
            "     COD_TRIBUTACAO=@CODTRIBUTACAO" & sVal & " ," & vbCrLf & _
            "     COD_SITUACAO=@CODSITUACAO" & sVal & " ," & vbCrLf & _
            "     COD_ORIGEM=@CODORIGEM" & sVal & " ," & vbCrLf & _
            "     PER_TRIBUTACAO=@PERTRIBUTACAO" & sVal & " ," & vbCrLf & _
            "     PER_SITUACAO=@PERSITUACAO" & sVal & " ," & vbCrLf & _
            "     PER_MVA=@PERMVA" & sVal & " ," & vbCrLf & _
            "     VLR_PER_IPI=@VLRIPI" & sVal & " ," & vbCrLf & _
            "     COD_PIS=@CODPIS" & sVal & " ," & vbCrLf & _
            "     PER_PIS=@PERPIS" & sVal & " ," & vbCrLf & _
            "     COD_COFINS=@CODCOFINS" & sVal & " ," & vbCrLf & _
            "     PER_COFINS=@PERCOFINS" & sVal & " ," & vbCrLf & _
            "     DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf

            If sCodGrupo <> String.Empty Then
                sSql &= " ,COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO" & sVal & vbCrLf
            End If

            ' The WHERE ends in AND so that one of the two product conditions below completes it.
            sSql &= _
            "  WHERE " & vbCrLf & _
            "     COD_LOJA=@CODLOJA AND " & vbCrLf & _
            "     FLG_FISCAL=@FLGFISCAL" & sVal & "  AND " & vbCrLf & _
            "     FLG_OPERACAO=@FLGOPERACAO" & sVal & " AND " & vbCrLf

            If bZero = False Then
                sSql &= " COD_PRODUTO = @CODPRODUTO" & sVal & " " & vbCrLf
            Else
                ' Pads the stored code with zeros up to iTamanho before comparing. Example: '45'
                ' with iTamanho 5 becomes '00045'.
                sSql &= " (REPLICATE('0'," & CStr(iTamanho) & " - LEN(COD_PRODUTO)) + COD_PRODUTO) = @CODPRODUTO" & sVal & " " & vbCrLf
            End If

        Catch excErr As Exception
            sSql = String.Empty
        End Try
        Return sSql

    End Function
    ''' <summary>
    ''' Inserts or updates a PIS rate keyed by code and flag. If no row has that pair it is
    ''' inserted; otherwise only its percentage and change date are updated. Example: dPer 1,65 is
    ''' written as 1.65.
    ''' </summary>
    Public Shared Function Pis(sCodPis As String, sFlgPis As String, dPer As Decimal) As String
        Dim sSql As String = ""

        sSql = " IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS " & _
               " WHERE " & _
               " COD_PIS = '" & EscaparTexto(sCodPis) & "' AND " & _
               " FLAG_PIS = '" & EscaparTexto(sFlgPis) & "') " & vbCrLf & _
               " BEGIN " & vbCrLf

        ' The insert and the update write the same percentage, so both paths leave the same rate.
        sSql &= " INSERT INTO TB_PIS(COD_PIS, " & vbCrLf & _
                " FLAG_PIS, " & vbCrLf & _
                " PER_PIS, " & vbCrLf & _
                " DTA_ULT_ALTERACAO) " & vbCrLf & _
                " VALUES ( " & _
                "'" & EscaparTexto(sCodPis) & "', " & vbCrLf & _
                "'" & EscaparTexto(sFlgPis) & "', " & vbCrLf & _
                "" & dPer.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " GETDATE()) " & vbCrLf

        sSql &= " END " & vbCrLf & _
                " ELSE " & vbCrLf & _
                " BEGIN " & vbCrLf

        sSql &= " UPDATE TB_PIS SET " & vbCrLf & _
                " PER_PIS = " & dPer.ToString.Replace(",", ".") & ", " & vbCrLf & _
                " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " COD_PIS = '" & EscaparTexto(sCodPis) & "' AND " & vbCrLf & _
                " FLAG_PIS = '" & EscaparTexto(sFlgPis) & "'" & vbCrLf

        sSql &= " END " & vbCrLf

        Return sSql


    End Function

    ''' <summary>
    ''' Inserts one classification with its description and the current time. Unlike Pis, it checks
    ''' nothing beforehand, so an existing code is handled only by whatever constraints the table
    ''' has.
    ''' </summary>
    Public Shared Function InserirNcm(sCodNcm As String, sDscNcm As String) As String

        Dim sSql As String = ""

        sSql = " INSERT INTO TB_CLASSIFICACAO( " & vbCrLf & _
               " COD_CLASSIFICACAO, " & vbCrLf & _
               " DSC_CLASSIFICACAO, " & vbCrLf & _
               " DTA_ULT_ALTERACAO) " & vbCrLf & _
               " VALUES ( " & vbCrLf & _
               " '" & EscaparTexto(sCodNcm) & "', " & vbCrLf & _
               " '" & EscaparTexto(sDscNcm) & "', " & vbCrLf & _
               " GETDATE()) " & vbCrLf

        Return sSql

    End Function
    ''' <summary>
    ''' Inserts or updates a fiscal operation row keyed by classification, operation type,
    ''' operation, CPF/CNPJ flag, state, store and product. sCOD_CLASSIFICACAO is matched against
    ''' DSC_CLASSIFICACAO, a description, and turned into a code by TOP 1. sCOD_CFOP is likewise
    ''' turned into IDE_CFOP.
    ''' </summary>
    Public Shared Function InserirDadosOperacao(sCOD_CLASSIFICACAO As String,
                                                sCOD_TRIBUTACAO As String,
                                                sCOD_SITUACAO As String,
                                                sFLG_TIPO_OPERACAO As String,
                                                sFLG_OPERACAO As String,
                                                dPER_TRIBUTACAO As Decimal,
                                                sFLG_CGCPF As String,
                                                sFLG_ESTADO As String,
                                                sCOD_LOJA As String,
                                                sCOD_PRODUTO As String, sCOD_CFOP As String) As String

        Dim sSql As String = ""

        sSql = " IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_DADOS_OPERACAO  " & vbCrLf & _
               "             WHERE  " & vbCrLf & _
               "             COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & EscaparTexto(sCOD_CLASSIFICACAO) & "') AND  " & vbCrLf & _
               "             FLG_TIPO_OPERACAO = '" & EscaparTexto(sFLG_TIPO_OPERACAO) & "' AND   " & vbCrLf & _
               "             FLG_OPERACAO = '" & EscaparTexto(sFLG_OPERACAO) & "' AND " & vbCrLf & _
               "             FLG_CGCPF = '" & EscaparTexto(sFLG_CGCPF) & "' AND " & vbCrLf & _
               "             FLG_ESTADO = '" & EscaparTexto(sFLG_ESTADO) & "' AND  " & vbCrLf & _
               "             COD_LOJA = '" & EscaparTexto(sCOD_LOJA) & "' AND " & vbCrLf & _
               "             COD_PRODUTO = '" & EscaparTexto(sCOD_PRODUTO) & "') " & vbCrLf & _
               " BEGIN " & vbCrLf & _
               "   INSERT INTO TB_DADOS_OPERACAO( " & vbCrLf & _
               "   COD_CLASSIFICACAO, " & vbCrLf & _
               "   COD_TRIBUTACAO, " & vbCrLf & _
               "   COD_SITUACAO, " & vbCrLf & _
               "   FLG_TIPO_OPERACAO, " & vbCrLf & _
               "   FLG_OPERACAO, " & vbCrLf & _
               "   PER_TRIBUTACAO, " & vbCrLf & _
               "   FLG_CGCPF, " & vbCrLf & _
               "   FLG_ESTADO, " & vbCrLf & _
               "   COD_LOJA, " & vbCrLf & _
               "   COD_PRODUTO, " & vbCrLf & _
               "   IDE_CFOP) " & vbCrLf & _
               "   VALUES( " & vbCrLf & _
               "   (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & EscaparTexto(sCOD_CLASSIFICACAO) & "'), " & vbCrLf & _
               "   '" & EscaparTexto(sCOD_TRIBUTACAO) & "', " & vbCrLf & _
               "   '" & EscaparTexto(sCOD_SITUACAO) & "', " & vbCrLf & _
               "   '" & EscaparTexto(sFLG_TIPO_OPERACAO) & "', " & vbCrLf & _
               "   '" & EscaparTexto(sFLG_OPERACAO) & "', " & vbCrLf & _
               "   " & dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
               "   '" & EscaparTexto(sFLG_CGCPF) & "', " & vbCrLf & _
               "   '" & EscaparTexto(sFLG_ESTADO) & "', " & vbCrLf & _
               "   '" & EscaparTexto(sCOD_LOJA) & "', " & vbCrLf & _
               "   '" & EscaparTexto(sCOD_PRODUTO) & "', " & vbCrLf & _
               "   (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '" & EscaparTexto(sCOD_CFOP) & "')) " & vbCrLf & _
               " END  " & vbCrLf & _
               " ELSE " & vbCrLf & _
               " BEGIN " & vbCrLf & _
               "   UPDATE TB_DADOS_OPERACAO SET  " & vbCrLf & _
               "   COD_TRIBUTACAO = '" & EscaparTexto(sCOD_TRIBUTACAO) & "', " & vbCrLf & _
               "   COD_SITUACAO = '" & EscaparTexto(sCOD_SITUACAO) & "' , " & vbCrLf & _
               "   PER_TRIBUTACAO = " & dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
               "   IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '" & EscaparTexto(sCOD_CFOP) & "') " & vbCrLf & _
               "   WHERE  " & vbCrLf & _
               "   COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & EscaparTexto(sCOD_CLASSIFICACAO) & "') AND  " & vbCrLf & _
               "   FLG_TIPO_OPERACAO = '" & EscaparTexto(sFLG_TIPO_OPERACAO) & "' AND   " & vbCrLf & _
               "   FLG_OPERACAO = '" & EscaparTexto(sFLG_OPERACAO) & "' AND " & vbCrLf & _
               "   FLG_CGCPF = '" & EscaparTexto(sFLG_CGCPF) & "' AND " & vbCrLf & _
               "   FLG_ESTADO = '" & EscaparTexto(sFLG_ESTADO) & "' AND  " & vbCrLf & _
               "   COD_LOJA = '" & EscaparTexto(sCOD_LOJA) & "' AND " & vbCrLf & _
               "   COD_PRODUTO = '" & EscaparTexto(sCOD_PRODUTO) & "' " & vbCrLf & _
               " END " & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Makes a value safe to place between single quotes by doubling each quote. Example: a'b
    ''' becomes a''b. Nothing gives an empty string, so the literal ends up as ''.
    ''' </summary>
    Private Shared Function EscaparTexto(sValor As String) As String
        If sValor Is Nothing Then
            Return String.Empty
        End If
        Return sValor.Replace("'", "''")
    End Function

End Class
