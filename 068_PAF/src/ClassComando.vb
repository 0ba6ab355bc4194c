''' <summary>
''' Builds SQL Server command text for store, terminal, sale and fiscal-device data. Every public
''' function is Shared, keeps no state between calls and returns a string for a caller to execute.
''' Each caller-supplied value goes through SqlTexto before it is placed inside a quoted T-SQL
''' literal; comma-separated product codes go through SqlLista instead. Several functions return one
''' batch holding many SELECTs, and the result sets come back in the order the text is built, so
''' adding, removing or reordering a SELECT shifts the position of every set after it. Dates arrive
''' as text and are compared either directly with datetime columns or with CONVERT(VARCHAR, column,
''' 112), which yields the eight-digit yyyymmdd form.
''' </summary>
Public Class ClassComando

#Region "Comandos SQL"
    ''' <summary>
    ''' Doubles every single quote so the value can sit between the quotes of a T-SQL string
    ''' literal: a'b becomes a''b, which the server reads back as a'b. Every value spliced into a
    ''' literal in this class goes through here, so a new parameter needs the same treatment.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        Return Replace(sValor, "'", "''")
    End Function

    ''' <summary>
    ''' Turns a comma-separated list of codes into quoted T-SQL literals for an IN clause. For the
    ''' input 1, '2',x'y the split gives 1, '2' and x'y. After trimming, the already quoted '2'
    ''' loses its outer quotes. Each item is then escaped and wrapped, giving '1','2','x''y'.
    ''' Because a pre-quoted item is unwrapped before it is escaped, quoting a code in advance never
    ''' produces doubled outer quotes.
    ''' </summary>
    Private Shared Function SqlLista(ByVal sValores As String) As String
        ' Splitting happens on every comma, so this list format cannot carry a comma inside a
        ' single code.
        Dim aItens() As String = sValores.Split(","c)
        For i As Integer = 0 To aItens.Length - 1
            Dim sValor As String = aItens(i).Trim
            ' Only an item at least two characters long with a quote at both ends counts as
            ' pre-quoted. Its inner doubled quotes are undoubled first so that SqlTexto does not
            ' double them twice. A lone quote character is kept and escaped into ''''. An empty
            ' item, as from two commas in a row, becomes the empty literal ''.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                sValor = sValor.Substring(1, sValor.Length - 2).Replace("''", "'")
            End If
            aItens(i) = "'" & SqlTexto(sValor) & "'"
        Next
        ' Joined with bare commas to fit the IN ( ... ) that the callers put around the result.
        Return String.Join(",", aItens)
    End Function

    ''' <summary>
    ''' Reads the device and software identification stored in TB_PAF for one store, and optionally
    ''' for one terminal. The columns are those InsertDadosPaf writes, plus DTA_VERSAO_PAF, which
    ''' that upsert does not set.
    ''' </summary>
    Public Shared Function DadosPaf(ByVal sCodloja As String, ByVal sTerminal As String) As String
        Dim MComand As String = " SELECT " & vbNewLine _
                               & " COD_LOJA, " & vbNewLine _
                               & " COD_TERMINAL, " & vbNewLine _
                               & " NRO_SERIE, " & vbNewLine _
                               & " FLG_TIPO, " & vbNewLine _
                               & " DSC_MARCA, " & vbNewLine _
                               & " DSC_MODELO, " & vbNewLine _
                               & " DSC_VERSAO_SOFTWARE, " & vbNewLine _
                               & " DTA_INSTALACAO_SOFTWARE, " & vbNewLine _
                               & " NRO_SEQUENCIAL, " & vbNewLine _
                               & " NRO_CNPJ_DESENVOLVEDOR, " & vbNewLine _
                               & " DSC_ESTADUAL_DESENVOLVEDOR, " & vbNewLine _
                               & " DSC_MUNICIPAL_DESENVOLVEDOR, " & vbNewLine _
                               & " DSC_DENOMINACAO_DESENVOLVEDORA, " & vbNewLine _
                               & " COD_MD5, " & vbNewLine _
                               & " DSC_VERSAO_REQUESITO, " & vbNewLine _
                               & " FLG_MEMORIA_ADICIONAL, " & vbNewLine _
                               & " NRO_USUARIO, " & vbNewLine _
                               & " NRO_LAUDO_PAF, " & vbNewLine _
                               & " DSC_LAUDO_PAF, " & vbNewLine _
                               & " DTA_VERSAO_PAF, " & vbNewLine _
                               & " COD_NACIONAL, " & vbNewLine _
                               & " DSC_VERSAO_ECF, " & vbNewLine _
                               & " DSC_VERSAO_PAF, " & vbNewLine _
                               & " DTA_ULT_ALTERACAO " & vbNewLine _
                               & " FROM TB_PAF " & vbNewLine _
                               & " WHERE " & vbNewLine _
                               & " COD_LOJA = '" & SqlTexto(sCodloja) & "' " & vbNewLine
        ' A terminal code that is empty or only spaces removes the terminal filter, so every
        ' terminal of the store is returned. The Trim call requires sTerminal not to be Nothing.
        If sTerminal.Trim <> String.Empty Then
            MComand &= " AND COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If

        Return MComand
    End Function

    ''' <summary>
    ''' Lists the TB_ECF reduction records of one store for one day, ordered by DTA_ECF. The day is
    ''' matched by converting DTA_ECF with style 112, so sDtFatat has to be the eight-digit yyyymmdd
    ''' text. That conversion drops any time part of the column, so every record of that day matches
    ''' whatever its time.
    ''' </summary>
    Public Shared Function ECF(ByVal sCodloja As String, ByVal sDtFatat As String)
        Dim MComand = " SELECT " & vbNewLine _
                    & "DTA_ECF, " & vbNewLine _
                    & "NRO_TERMINAL, " & vbNewLine _
                    & "COD_LOJA, " & vbNewLine _
                    & "DTA_REDUCAO, " & vbNewLine _
                    & "NRO_SERIE " & vbNewLine _
                    & " FROM " & vbNewLine _
                    & "TB_ECF " & vbNewLine _
                    & " WHERE " & vbNewLine _
                    & "COD_LOJA = '" & SqlTexto(sCodloja) & "' AND " & vbNewLine _
                    & "CONVERT(VARCHAR,DTA_ECF ,112) = '" & SqlTexto(sDtFatat) & "' " & vbNewLine _
                    & " ORDER BY " & vbNewLine _
                    & "DTA_ECF " & vbNewLine
        Return MComand
    End Function

    ''' <summary>
    ''' Returns the company header of one store: name, CNPJ and state registration from TB_EMPRESAS,
    ''' plus an empty municipal registration column. This gives it the same shape as the header sets
    ''' that FISCO_Estoque, FISCO_ReducaoZ and VendaCpf put first in their batches. The text is
    ''' accumulated in an Object variable and returned as that String.
    ''' </summary>
    Public Shared Function Estabelecimento(ByVal sCodLoja As String)
        Dim mComand As Object
        mComand = String.Empty
        mComand &= " SELECT " & vbNewLine _
                    & " DSC_RAZAO_SOCIAL, " & vbNewLine _
                    & " NRO_CNPJ, " & vbNewLine _
                    & " DSC_INSCRICAO_ESTADUAL, " & vbNewLine _
                    & " '' AS DSC_INSCRICAO_MUNICIPAL " & vbNewLine _
                    & " FROM TB_EMPRESAS " & vbNewLine _
                    & " WHERE " & vbNewLine _
                    & " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine
        Return mComand
    End Function

    ''' <summary>
    ''' Builds a two-set batch: the company header, then one row per active product of the store
    ''' with its stock position as of the end of sDtFim. sDtFim is written in front of ' 23:59:59',
    ''' so it must be a date-only text the server can read, such as yyyymmdd. The cutoff is then the
    ''' last second of that day.
    ''' </summary>
    Public Shared Function FISCO_Estoque(ByVal sCodLoja As String, ByVal sDtFim As String) As String
        Dim MComand As String = String.Empty

        ' First result set: the same company header Estabelecimento builds, placed before the
        ' stock rows.
        MComand = " SELECT " & vbNewLine _
                & " DSC_RAZAO_SOCIAL, " & vbNewLine _
                & " NRO_CNPJ, " & vbNewLine _
                & " DSC_INSCRICAO_ESTADUAL, " & vbNewLine _
                & " '' AS DSC_INSCRICAO_MUNICIPAL " & vbNewLine _
                & " FROM TB_EMPRESAS " & vbNewLine _
                & " WHERE " & vbNewLine _
                & " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine

        ' Each ISNULL(IM.x, PE.x) takes the value from the product's latest qualifying movement
        ' line, falling back to the current stock row when there is none. VALOR_COMPRA is a unit
        ' cost: a purchase value of 12.00 with package quantity 12 gives 1.00, and a package
        ' quantity of 0 divides by 1 instead, giving 12.00. Tax codes F, N, T and S become 2, 1, 3
        ' and 4, and anything else 0. ALIQUOTA carries the rate as text only for S and T. A NULL
        ' or 'S' rounding flag gives 'T', and negative stock sets SituacaoEstoque to 1.
        MComand &= " SELECT " & vbNewLine _
                & " PB.COD_PRODUTO, " & vbNewLine _
                & " ISNULL(IM.DSC_PRODUTO,PB.DSC_PRODUTO) AS DSC_PRODUTO, " & vbNewLine _
                & " ISNULL(IM.COD_UNIDADE,ISNULL(PB.COD_UNIDADE,'UN')) AS COD_UNIDADE, " & vbNewLine _
                & " CASE WHEN ISNULL(PB.FLAG_ARREDONDAMENTO,'S') = 'S' THEN 'T' ELSE 'F' END IsArredondado, " & vbNewLine _
                & " CASE WHEN ISNULL(PB.FLAG_PROPRIO,'N') = 'S' THEN 0 ELSE 1 END Ippt, " & vbNewLine _
                & " CASE WHEN ISNULL(IM.QTD_ESTOQUE,PE.QTA_ESTOQUE) < 0 THEN 1 ELSE 0 END SituacaoEstoque, " & vbNewLine _
                & " CASE ISNULL(IM.COD_TRIBUTACAO,OP.COD_TRIBUTACAO) WHEN 'F' THEN 2 " & vbNewLine _
                & "						WHEN 'N' THEN 1 " & vbNewLine _
                & "						WHEN 'S' THEN 4 " & vbNewLine _
                & "						WHEN 'T' THEN 3 " & vbNewLine _
                & "						ELSE 0 end AS SituacaoTributaria, " & vbNewLine _
                & " CASE WHEN ISNULL(IM.COD_TRIBUTACAO,OP.COD_TRIBUTACAO) IN ('S', 'T') THEN CAST(ISNULL(IM.PER_TRIBUTACAO,OP.PER_TRIBUTACAO) AS VARCHAR) " & vbNewLine _
                & "													  ELSE '' END AS ALIQUOTA, " & vbNewLine _
                & " (ISNULL(IM.VLR_COMPRA,PE.VALOR_COMPRA) / CASE WHEN ISNULL(IM.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) = 0 THEN 1 ELSE ISNULL(IM.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) END) AS VALOR_COMPRA, " & vbNewLine _
                & " ISNULL(IM.QTD_EMBALAGEM,PE.QTA_EMBALAGEM) AS QTA_EMBALAGEM, " & vbNewLine _
                & " ISNULL(IM.VLR_ITEM,PE.VALOR_VENDA) AS VALOR_VENDA, " & vbNewLine _
                & " ISNULL(IM.QTD_ESTOQUE,PE.QTA_ESTOQUE) AS QTA_ESTOQUE, " & vbNewLine _
                & " ISNULL(IM.COD_TRIBUTACAO,OP.COD_TRIBUTACAO) AS COD_TRIBUTACAO, " & vbNewLine _
                & " ISNULL(IM.PER_TRIBUTACAO,OP.PER_TRIBUTACAO) AS PER_TRIBUTACAO, " & vbNewLine _
                & " ISNULL(C.DSC_CLASSIFICACAO, '00000000') AS DSC_CLASSIFICACAO, " & vbNewLine _
                & " ISNULL(PB.DSC_CEST,'       ') AS DSC_CEST " & vbNewLine _
                & " FROM TB_PRODUTO_BASICO PB " & vbNewLine _
                & " LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbNewLine _
                & " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbNewLine

        ' The three correlated subqueries share one filter and one ORDER BY, so each reads a field
        ' of the same top row. That row is the newest line of the product in the store dated no
        ' later than the cutoff, excluding movement type 'N' and negative IDE_SEQFIS; ties on date
        ' go to the highest IDE_SEQFIS. Pinning number, date and sequence together ties IM to that
        ' single line. The WHERE on PE.STATUS_PRODUTO and PE.COD_LOJA drops products with no stock
        ' row in the store, so the outer join to PE acts as an inner join here.
        MComand &= " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine _
                & " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine _
                & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbNewLine _
                & " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbNewLine _
                & " OP.COD_LOJA = PE.COD_LOJA AND" & vbNewLine _
                & " OP.FLG_PRINCIPAL = 'S' " & vbNewLine _
                & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM (NOLOCK) ON" & vbNewLine _
                & " IM.COD_PRODUTO = PE.COD_PRODUTO AND" & vbNewLine _
                & " IM.COD_LOJA = PE.COD_LOJA AND" & vbNewLine _
                & " IM.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO " & _
                " WHERE " & _
                " COD_PRODUTO = PE.COD_PRODUTO AND " & _
                " COD_LOJA = PE.COD_LOJA AND " & _
                " FLG_MOVIMENTACAO Not IN ('N') AND " & _
                " IDE_SEQFIS >= 0 AND " & _
                " DTA_MOVIMENTACAO <= '" & SqlTexto(sDtFim) & " 23:59:59' " & _
                " ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC) AND" & vbNewLine _
                & " IM.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO " & _
                " WHERE " & _
                " COD_PRODUTO = PE.COD_PRODUTO AND " & _
                " COD_LOJA = PE.COD_LOJA AND " & _
                " FLG_MOVIMENTACAO Not IN ('N') AND " & _
                " IDE_SEQFIS >= 0 AND " & _
                " DTA_MOVIMENTACAO <= '" & SqlTexto(sDtFim) & " 23:59:59' " & _
                " ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC) AND" & vbNewLine _
                & " IM.IDE_SEQFIS = (SELECT TOP 1 IDE_SEQFIS FROM TB_ITENS_MOVIMENTACAO " & _
                " WHERE " & _
                " COD_PRODUTO = PE.COD_PRODUTO AND " & _
                " COD_LOJA = PE.COD_LOJA AND " & _
                " FLG_MOVIMENTACAO Not IN ('N') AND " & _
                " IDE_SEQFIS >= 0 AND " & _
                " DTA_MOVIMENTACAO <= '" & SqlTexto(sDtFim) & " 23:59:59' " & _
                " ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC) " & vbNewLine _
                & " WHERE " & vbNewLine _
                & " ISNULL(PE.STATUS_PRODUTO,'') = 'A' AND " & vbNewLine _
                & " PE.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine _
                & " ORDER BY PB.DSC_PRODUTO" & vbNewLine
        Return MComand

    End Function

    ''' <summary>
    ''' Builds the batch for one daily reduction report of one terminal. It starts with a
    ''' variable-assignment SELECT, which returns no rows. Five result sets follow in order: company
    ''' header, the TB_ECF reduction row, per-tax ECF totals, a per-product sales summary and
    ''' per-tax net totals from the sale items. sDtFim is both compared with CONVERT(..., 112)
    ''' output and compared directly with DTA_ECF, so it has to be in the eight-digit yyyymmdd form.
    ''' </summary>
    Public Shared Function FISCO_ReducaoZ(ByVal sCodLoja As String, ByVal sTerminal As String, ByVal sDtFim As String) As String
        Dim MComand As String = String.Empty
        ' Each variable is the device's own total minus the matching total summed from that
        ' terminal's sale items for the day, so zero means the two agree. For example, gross
        ' 100.00 with discount 5.00 and cancellations 10.00 gives a device net of 85.00. If the
        ' items that are neither cancelled nor returned sum to 84.50, @VLRLIQ is 0.50. If no
        ' TB_ECF row or no item matches, one side is NULL and so is the variable. More than one
        ' matching TB_ECF row makes the server reject the scalar subquery. Items with NULL status
        ' count as 'Q'.
        MComand &= " DECLARE @VLRDIF AS DECIMAL(12,2), @QTDITEM AS DECIMAL(12,2), @VLRDESC AS DECIMAL(12,2), @VLRLIQ AS DECIMAL(12,2), @DIFLIQ AS DECIMAL(12,2)" & vbNewLine & _
            " " & vbNewLine & _
            " SELECT @VLRDIF = (SELECT  E.VLR_CANCELAMENTO  FROM TB_ECF E  WHERE  E.NRO_TERMINAL ='" & SqlTexto(sTerminal) & "' AND " & _
            " E.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  E.DTA_ECF = '" & SqlTexto(sDtFim) & "') - " & vbNewLine & _
            "				   (SELECT " & vbNewLine & _
            "					SUM(CASE WHEN ISNULL(STS_ITEM_MOVIMENTACAO,'Q') = 'C' THEN I.VLR_LIQUIDO ELSE 0 END)" & vbNewLine & _
            "					FROM TB_ITENS_MOVIMENTACAO I  " & vbNewLine & _
            "					LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine & _
            "					V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine & _
            "					V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbNewLine & _
            "					V.COD_LOJA = I.COD_LOJA " & vbNewLine & _
            "					WHERE " & vbNewLine & _
            "					CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtFim) & "' AND  " & vbNewLine & _
            "					I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine & _
            "					I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine & _
            "              V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "')," & vbNewLine & _
            "   @VLRDESC = (SELECT  E.VLR_DESCONTO  FROM TB_ECF E  WHERE  E.NRO_TERMINAL ='" & SqlTexto(sTerminal) & "' AND " & _
            " E.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  E.DTA_ECF = '" & SqlTexto(sDtFim) & "') - " & vbNewLine & _
            "				   (SELECT " & vbNewLine & _
            "					SUM(CASE WHEN ISNULL(STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') AND I.VLR_DESC_TOTAL >= 0 THEN I.VLR_DESC_TOTAL ELSE 0 END)" & vbNewLine & _
            "					FROM TB_ITENS_MOVIMENTACAO I  " & vbNewLine & _
            "					LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine & _
            "					V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine & _
            "					V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbNewLine & _
            "					V.COD_LOJA = I.COD_LOJA " & vbNewLine & _
            "					WHERE " & vbNewLine & _
            "					CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtFim) & "' AND  " & vbNewLine & _
            "					I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine & _
            "					I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine & _
            "              V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "')," & vbNewLine & _
            "   @VLRLIQ = (SELECT  E.VLR_BRUTO - (E.VLR_DESCONTO + E.VLR_CANCELAMENTO)  FROM TB_ECF E  WHERE  E.NRO_TERMINAL ='" & SqlTexto(sTerminal) & "' AND " & _
            " E.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  E.DTA_ECF = '" & SqlTexto(sDtFim) & "') - " & vbNewLine & _
            "				   (SELECT " & vbNewLine & _
            "					SUM(CASE WHEN ISNULL(STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') THEN I.VLR_LIQUIDO ELSE 0 END)" & vbNewLine & _
            "					FROM TB_ITENS_MOVIMENTACAO I  " & vbNewLine & _
            "					LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine & _
            "					V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine & _
            "					V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbNewLine & _
            "					V.COD_LOJA = I.COD_LOJA " & vbNewLine & _
            "					WHERE " & vbNewLine & _
            "					CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtFim) & "' AND  " & vbNewLine & _
            "					I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine & _
            "					I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine & _
            "              V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "') " & vbNewLine

        ' First result set the caller receives, because the assignment SELECT above produces none.
        MComand &= " Select " & vbNewLine _
                & " DSC_RAZAO_SOCIAL, " & vbNewLine _
                & " NRO_CNPJ, " & vbNewLine _
                & " DSC_INSCRICAO_ESTADUAL, " & vbNewLine _
                & " '' AS DSC_INSCRICAO_MUNICIPAL " & vbNewLine _
                & " FROM TB_EMPRESAS " & vbNewLine _
                & " WHERE " & vbNewLine _
                & " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine

        ' Second result set: the reduction counters, dates, gross total and final grand total
        ' recorded for this terminal, store and day. The day is matched by direct equality on
        ' DTA_ECF.
        MComand &= " SELECT " & vbNewLine _
                & " E.NRO_SERIE, " & vbNewLine _
                & " E.NRO_REDUCAOZ, " & vbNewLine _
                & " E.COO_REDUCAOZ, " & vbNewLine _
                & " E.NRO_REINICIO, " & vbNewLine _
                & " E.DTA_ECF, " & vbNewLine _
                & " E.DTA_REDUCAO, " & vbNewLine _
                & " E.VLR_BRUTO, " & vbNewLine _
                & " E.NRO_GTFINAL " & vbNewLine _
                & " FROM TB_ECF E " & vbNewLine _
                & " WHERE " & vbNewLine _
                & " E.NRO_TERMINAL ='" & SqlTexto(sTerminal) & "' AND " & vbNewLine _
                & " E.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
                & " E.DTA_ECF = '" & SqlTexto(sDtFim) & "' " & vbNewLine _
                & " ORDER BY E.DTA_ECF " & vbNewLine

        ' Third result set: the per-tax totals stored for the device that day, with a NULL tax
        ' code read as 'F' and a NULL rate or value read as 0. A row with no sales value is kept
        ' only when that day's items for the terminal include a line with the same tax code and
        ' rate. That line must not be returned and must not belong to a returned sale. The TOP 1
        ' ... IS NOT NULL subquery serves as this existence test.
        MComand &= " SELECT " & vbNewLine _
                & " ISNULL(ECFD.COD_TRIBUTADO, 'F') AS COD_TRIBUTADO, " & vbNewLine _
                & " ISNULL(ECFD.PER_TRIBUTACAO, 0) AS PER_TRIBUTACAO, " & vbNewLine _
                & " ISNULL(ECFD.VLR_VENDA, 0) AS VLR_VENDA " & vbNewLine _
                & " FROM TB_DADOS_ECF ECFD " & vbNewLine _
                & " WHERE " & vbNewLine _
                & " ECFD.NRO_TERMINAL ='" & SqlTexto(sTerminal) & "' AND " & vbNewLine _
                & " ECFD.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
                & " ECFD.DTA_ECF = '" & SqlTexto(sDtFim) & "' AND " & vbNewLine _
                & " ( ECFD.VLR_VENDA > 0  OR " & vbNewLine _
                & "  (SELECT TOP 1 COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO " & vbNewLine _
                & "				  LEFT OUTER JOIN TB_VENDAS On" & vbNewLine _
                & "				  TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND" & vbNewLine _
                & "				  TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND" & vbNewLine _
                & "				  TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA" & vbNewLine _
                & "				  WHERE " & vbNewLine _
                & "				  CONVERT(VARCHAR,TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO,112) = DTA_ECF AND " & vbNewLine _
                & "				  TB_ITENS_MOVIMENTACAO.COD_TRIBUTACAO = ECFD.COD_TRIBUTADO AND " & vbNewLine _
                & "				  ISNULL(TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO,0) = ECFD.PER_TRIBUTACAO AND" & vbNewLine _
                & "				  TB_ITENS_MOVIMENTACAO.COD_LOJA = ECFD.COD_LOJA AND " & vbNewLine _
                & "				  TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO <> 'D' AND " & vbNewLine _
                & "				  ISNULL(TB_VENDAS.STS_VENDA,'') <> 'D' AND" & vbNewLine _
                & "				  TB_VENDAS.COD_TERMINAL = ECFD.NRO_TERMINAL) IS NOT NULL) " & vbNewLine

        ' Fourth result set: one row per product and normalised tax code and rate sold at this
        ' terminal on this day. QTD_PEDIDO1 adds every quantity. QTD_PEDIDO, VLR_DESC_TOTAL and
        ' VLR_LIQUIDO leave out cancelled ('C') lines, and VLR_CANCELAMENTO adds only those. The
        ' three variables from the first statement repeat on every row. A NULL or empty tax code
        ' becomes 'F', an 'F' code carries rate 0, and a product without a classification gets a
        ' fixed default code.
        MComand &= " SELECT " & vbNewLine _
     & " I.COD_PRODUTO,  " & vbNewLine _
     & " ISNULL(PB.DSC_PRODUTO,I.DSC_PRODUTO) AS DSC_PRODUTO,  " & vbNewLine _
     & " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine _
     & " ISNULL(PB.DSC_CEST,'       ') AS DSC_CEST, " & vbNewLine _
     & " ISNULL(C.DSC_CLASSIFICACAO,'30049024') AS DSC_CLASSIFICACAO, " & vbNewLine _
     & " @VLRDIF AS VLR_DIFERENCA, " & vbNewLine _
     & " @VLRDESC AS VLR_DESCONTO, " & vbNewLine _
     & " @VLRLIQ AS VLR_DIFLIQ, " & vbNewLine _
     & " SUM(I.QTD_PEDIDO) AS QTD_PEDIDO1, " & vbNewLine _
     & " SUM(CASE WHEN ISNULL(STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') THEN I.QTD_PEDIDO ELSE 0 END) AS QTD_PEDIDO, " & vbNewLine _
     & " SUM(CASE WHEN I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND I.VLR_DESC_TOTAL >= 0 THEN I.VLR_DESC_TOTAL ELSE 0 END) AS VLR_DESC_TOTAL, " & vbNewLine _
     & " SUM(CASE WHEN ISNULL(STS_ITEM_MOVIMENTACAO,'Q') = 'C' THEN I.VLR_LIQUIDO ELSE 0 END) AS VLR_CANCELAMENTO, " & vbNewLine _
     & " 0 AS VLR_ACRESCIMO, " & vbNewLine _
     & " SUM(CASE WHEN ISNULL(STS_ITEM_MOVIMENTACAO,'Q') NOT IN ('C','D') THEN I.VLR_LIQUIDO ELSE 0 END) AS VLR_LIQUIDO, " & vbNewLine _
     & " CASE WHEN ISNULL(I.COD_TRIBUTACAO,'F') = '' THEN 'F' ELSE ISNULL(I.COD_TRIBUTACAO,'F') END AS COD_TRIBUTACAO, " & vbNewLine _
     & " (CASE WHEN I.COD_TRIBUTACAO = 'F' THEN 0 ELSE I.PER_TRIBUTACAO END) AS PER_TRIBUTACAO" & vbNewLine _
     & " FROM TB_ITENS_MOVIMENTACAO I  " & vbNewLine _
     & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine _
     & " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine _
     & " LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbNewLine _
     & " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO  " & vbNewLine
        ' The WHERE on V.COD_TERMINAL keeps only items with a matching sale. The condition
        ' I.STS_ITEM_MOVIMENTACAO <> 'D' also drops lines whose status is NULL, because a <>
        ' comparison with NULL is not true. The GROUP BY repeats the select expressions exactly,
        ' so a change to one must be copied to the other. Within each tax code, the rate is sorted
        ' as DECIMAL(6,2) so that rates order by value.
        MComand &= " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine _
     & " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine _
     & " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbNewLine _
     & " V.COD_LOJA = I.COD_LOJA " & vbNewLine _
     & " WHERE " & vbNewLine _
     & " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtFim) & "' AND  " & vbNewLine _
     & " I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
     & " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine _
     & " V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' AND " & vbNewLine _
     & " I.STS_ITEM_MOVIMENTACAO <> 'D' " & vbNewLine _
     & " GROUP BY I.COD_PRODUTO," & vbNewLine _
     & " ISNULL(PB.DSC_PRODUTO,I.DSC_PRODUTO), " & vbNewLine _
     & " ISNULL(PB.COD_UNIDADE,'UN'), " & vbNewLine _
     & " ISNULL(PB.DSC_CEST,'       '), " & vbNewLine _
     & " C.DSC_CLASSIFICACAO,  " & vbNewLine _
     & " CASE WHEN ISNULL(I.COD_TRIBUTACAO,'F') = '' THEN 'F' ELSE ISNULL(I.COD_TRIBUTACAO,'F') END, " & vbNewLine _
     & " (CASE WHEN I.COD_TRIBUTACAO = 'F' THEN 0 ELSE I.PER_TRIBUTACAO END) " & vbNewLine _
     & " ORDER BY CASE WHEN ISNULL(I.COD_TRIBUTACAO,'F') = '' THEN 'F' ELSE ISNULL(I.COD_TRIBUTACAO,'F') END, " & vbNewLine _
     & " CONVERT(DECIMAL(6,2),(CASE WHEN I.COD_TRIBUTACAO = 'F' THEN 0 ELSE I.PER_TRIBUTACAO END)) " & vbNewLine

        ' Fifth result set: net value per tax code and rate for this terminal and day, leaving out
        ' cancelled and returned lines. Unlike the product summary, the tax code is grouped as
        ' stored, so NULL and empty codes form groups of their own instead of joining 'F'.
        MComand &= " SELECT" & vbNewLine _
            & " I.COD_TRIBUTACAO," & vbNewLine _
            & " (CASE WHEN I.COD_TRIBUTACAO = 'F' THEN 0 ELSE I.PER_TRIBUTACAO END) AS PER_TRIBUTACAO," & vbNewLine _
            & " SUM(I.VLR_LIQUIDO) AS VLR_LIQUIDO" & vbNewLine _
            & " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine _
            & " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine _
            & " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine _
            & " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbNewLine _
            & " WHERE" & vbNewLine _
            & " I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND" & vbNewLine _
            & " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtFim) & "' AND" & vbNewLine _
            & " I.FLG_MOVIMENTACAO = 'V' and" & vbNewLine _
            & " I.STS_ITEM_MOVIMENTACAO not in ('D','C') AND " & vbNewLine _
            & " V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine _
            & " GROUP BY COD_TRIBUTACAO, (CASE WHEN I.COD_TRIBUTACAO = 'F' THEN 0 ELSE I.PER_TRIBUTACAO END)" & vbNewLine

        Return MComand

    End Function

    ''' <summary>
    ''' Builds an upsert for the TB_PAF row keyed by store and terminal. When no row has that pair,
    ''' every listed value is inserted; otherwise every non-key column listed is overwritten. Each
    ''' argument is written as a quoted string literal, so any non-text column relies on the server
    ''' converting that text, including DTA_INSTALACAO_SOFTWARE. Both branches set DTA_ULT_ALTERACAO
    ''' to the server's GETDATE().
    ''' </summary>
    Public Shared Function InsertDadosPaf(ByVal sCOD_LOJA As String, _
                                        ByVal sCOD_TERMINAL As String, _
                                        ByVal sNRO_SERIE As String, _
                                        ByVal sFLG_TIPO As String, _
                                        ByVal sDSC_MARCA As String, _
                                        ByVal sDSC_MODELO As String, _
                                        ByVal sDSC_VERSAO_SOFTWARE As String, _
                                        ByVal sDTA_INSTALACAO_SOFTWARE As String, _
                                        ByVal sNRO_SEQUENCIAL As String, _
                                        ByVal sNRO_CNPJ_DESENVOLVEDOR As String, _
                                        ByVal sDSC_ESTADUAL_DESENVOLVEDOR As String, _
                                        ByVal sDSC_MUNICIPAL_DESENVOLVEDOR As String, _
                                        ByVal sDSC_DENOMINACAO_DESENVOLVEDORA As String, _
                                        ByVal sCOD_MD5 As String, _
                                        ByVal sDSC_VERSAO_REQUESITO As String, _
                                        ByVal sFLG_MEMORIA_ADICIONAL As String, _
                                        ByVal sNRO_USUARIO As String, _
                                        ByVal sNRO_LAUDO_PAF As String, _
                                        ByVal sDSC_LAUDO_PAF As String, _
                                        ByVal sDSC_VERSAO_PAF As String, _
                                        ByVal sCOD_NACIONAL As String, _
                                        ByVal sDSC_VERSAO_ECF As String) As String
        ' The existence check and both branches use the same two key values, so an empty terminal
        ' code is a key of its own, not a wildcard. DTA_VERSAO_PAF and DTA_VERSAO_ECF, which
        ' DadosPaf and VendaCpf read, are written by neither branch.
        Dim MComand As String = " IF NOT EXISTS(SELECT COD_TERMINAL FROM TB_PAF WHERE COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "' AND COD_TERMINAL ='" & SqlTexto(sCOD_TERMINAL) & "') " & vbNewLine _
                                & " BEGIN " & vbNewLine _
                                & " 		INSERT INTO TB_PAF( " & vbNewLine _
                                & " 					COD_LOJA, " & vbNewLine _
                                & " 					COD_TERMINAL, " & vbNewLine _
                                & " 					NRO_SERIE, " & vbNewLine _
                                & " 					FLG_TIPO, " & vbNewLine _
                                & " 					DSC_MARCA, " & vbNewLine _
                                & " 					DSC_MODELO, " & vbNewLine _
                                & " 					DSC_VERSAO_SOFTWARE, " & vbNewLine _
                                & " 					DTA_INSTALACAO_SOFTWARE, " & vbNewLine _
                                & " 					NRO_SEQUENCIAL, " & vbNewLine _
                                & " 					NRO_CNPJ_DESENVOLVEDOR, " & vbNewLine _
                                & " 					DSC_ESTADUAL_DESENVOLVEDOR, " & vbNewLine _
                                & " 					DSC_MUNICIPAL_DESENVOLVEDOR, " & vbNewLine _
                                & " 					DSC_DENOMINACAO_DESENVOLVEDORA, " & vbNewLine _
                                & " 					COD_MD5, " & vbNewLine _
                                & " 					DSC_VERSAO_REQUESITO, " & vbNewLine _
                                & " 					FLG_MEMORIA_ADICIONAL, " & vbNewLine _
                                & " 					NRO_USUARIO, " & vbNewLine _
                                & " 					NRO_LAUDO_PAF, " & vbNewLine _
                                & " 					DSC_LAUDO_PAF, " & vbNewLine _
                                & " 					DSC_VERSAO_PAF, " & vbNewLine _
                                & "              COD_NACIONAL, " & vbNewLine _
                                & "              DSC_VERSAO_ECF, " & vbNewLine _
                                & " 					DTA_ULT_ALTERACAO) " & vbNewLine _
                                & " 					VALUES( " & vbNewLine _
                                & " 					'" & SqlTexto(sCOD_LOJA) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sCOD_TERMINAL) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sNRO_SERIE) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sFLG_TIPO) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_MARCA) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_MODELO) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_VERSAO_SOFTWARE) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDTA_INSTALACAO_SOFTWARE) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sNRO_SEQUENCIAL) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sNRO_CNPJ_DESENVOLVEDOR) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_ESTADUAL_DESENVOLVEDOR) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_MUNICIPAL_DESENVOLVEDOR) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_DENOMINACAO_DESENVOLVEDORA) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sCOD_MD5) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_VERSAO_REQUESITO) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sFLG_MEMORIA_ADICIONAL) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sNRO_USUARIO) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sNRO_LAUDO_PAF) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_LAUDO_PAF) & "', " & vbNewLine _
                                & " 					'" & SqlTexto(sDSC_VERSAO_PAF) & "', " & vbNewLine _
                                & "              '" & SqlTexto(sCOD_NACIONAL) & "', " & vbNewLine _
                                & "              '" & SqlTexto(sDSC_VERSAO_ECF) & "', " & vbNewLine _
                                & " 					GETDATE()) " & vbNewLine _
                                & " END " & vbNewLine _
                                & " ELSE " & vbNewLine _
                                & " BEGIN " & vbNewLine _
                                & " 			UPDATE TB_PAF SET  " & vbNewLine _
                                & " 					NRO_SERIE= '" & SqlTexto(sNRO_SERIE) & "', " & vbNewLine _
                                & " 					FLG_TIPO = '" & SqlTexto(sFLG_TIPO) & "', " & vbNewLine _
                                & " 					DSC_MARCA ='" & SqlTexto(sDSC_MARCA) & "', " & vbNewLine _
                                & " 					DSC_MODELO='" & SqlTexto(sDSC_MODELO) & "', " & vbNewLine _
                                & " 					DSC_VERSAO_SOFTWARE ='" & SqlTexto(sDSC_VERSAO_SOFTWARE) & "', " & vbNewLine _
                                & " 					DTA_INSTALACAO_SOFTWARE='" & SqlTexto(sDTA_INSTALACAO_SOFTWARE) & "', " & vbNewLine _
                                & " 					NRO_SEQUENCIAL ='" & SqlTexto(sNRO_SEQUENCIAL) & "', " & vbNewLine _
                                & " 					NRO_CNPJ_DESENVOLVEDOR ='" & SqlTexto(sNRO_CNPJ_DESENVOLVEDOR) & "', " & vbNewLine _
                                & " 					DSC_ESTADUAL_DESENVOLVEDOR='" & SqlTexto(sDSC_ESTADUAL_DESENVOLVEDOR) & "', " & vbNewLine _
                                & " 					DSC_MUNICIPAL_DESENVOLVEDOR ='" & SqlTexto(sDSC_MUNICIPAL_DESENVOLVEDOR) & "', " & vbNewLine _
                                & " 					DSC_DENOMINACAO_DESENVOLVEDORA='" & SqlTexto(sDSC_DENOMINACAO_DESENVOLVEDORA) & "', " & vbNewLine _
                                & " 					COD_MD5='" & SqlTexto(sCOD_MD5) & "', " & vbNewLine _
                                & " 					DSC_VERSAO_REQUESITO='" & SqlTexto(sDSC_VERSAO_REQUESITO) & "', " & vbNewLine _
                                & " 					FLG_MEMORIA_ADICIONAL='" & SqlTexto(sFLG_MEMORIA_ADICIONAL) & "', " & vbNewLine _
                                & " 					NRO_USUARIO='" & SqlTexto(sNRO_USUARIO) & "', " & vbNewLine _
                                & " 					NRO_LAUDO_PAF='" & SqlTexto(sNRO_LAUDO_PAF) & "', " & vbNewLine _
                                & " 					DSC_LAUDO_PAF ='" & SqlTexto(sDSC_LAUDO_PAF) & "', " & vbNewLine _
                                & " 					DSC_VERSAO_PAF='" & SqlTexto(sDSC_VERSAO_PAF) & "', " & vbNewLine _
                                & "              COD_NACIONAL = '" & SqlTexto(sCOD_NACIONAL) & "', " & vbNewLine _
                                & "              DSC_VERSAO_ECF = '" & SqlTexto(sDSC_VERSAO_ECF) & "', " & vbNewLine _
                                & " 					DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine _
                                & " 			WHERE  " & vbNewLine _
                                & " 			COD_LOJA = '" & SqlTexto(sCOD_LOJA) & "' AND  " & vbNewLine _
                                & " 			COD_TERMINAL ='" & SqlTexto(sCOD_TERMINAL) & "' " & vbNewLine _
                                & " END " & vbNewLine
        Return MComand
    End Function

    ''' <summary>
    ''' Builds a two-set batch for the kits of one store. The first set holds the active products
    ''' flagged as kits, with unit, product line, storage location, two attributes and prices. The
    ''' second set holds the kit component rows, each with its component's description and quantity,
    ''' ordered by COD_KIT so the rows of one kit arrive together.
    ''' </summary>
    Public Shared Function KIT(ByVal sCodLoja As String) As String
        ' Missing values default to empty text, unit 'UN', package quantity 1 and prices 0. The
        ' product-line join compares against ISNULL(PB.COD_LINHA_PRODUTO, ''), so a product
        ' without a line still picks up a line row whose code is empty, if one exists.
        Dim MComand As String = " SELECT " & vbNewLine _
         & " PB.COD_PRODUTO, " & vbNewLine _
         & " PB.DSC_PRODUTO, " & vbNewLine _
         & " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine _
         & " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbNewLine _
         & " LP.DSC_LINHA_PRODUTO, " & vbNewLine _
         & " ISNULL(EP.DSC_ENDERECO_PRODUTO,'') AS DSC_ENDERECO_PRODUTO, " & vbNewLine _
         & " ISNULL(PB.COD_ATRIBUTO_1,'') AS COD_ATRIBUTO_1, " & vbNewLine _
         & " ISNULL(AT1.DSC_ATRIBUTO_1,'') AS DSC_ATRIBUTO_1, " & vbNewLine _
         & " ISNULL(PB.COD_ATRIBUTO_2,'') AS COD_ATRIBUTO_2, " & vbNewLine _
         & " ISNULL(AT2.DSC_ATRIBUTO_2,'') AS DSC_ATRIBUTO_2, " & vbNewLine _
         & " ISNULL(PE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbNewLine _
         & " ISNULL(PE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbNewLine _
         & " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA " & vbNewLine _
         & " FROM TB_PRODUTO_BASICO PB " & vbNewLine _
         & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine _
         & " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine _
         & " LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON " & vbNewLine _
         & " LP.COD_LINHA_PRODUTO = ISNULL(PB.COD_LINHA_PRODUTO,'') " & vbNewLine _
         & " LEFT OUTER JOIN TB_ATRIBUTO_1 AT1 ON " & vbNewLine _
         & " AT1.COD_ATRIBUTO_1 = PB.COD_ATRIBUTO_1 " & vbNewLine _
         & " LEFT OUTER JOIN TB_ATRIBUTO_2 AT2 ON " & vbNewLine _
         & " AT2.COD_ATRIBUTO_2 = PB.COD_ATRIBUTO_2 " & vbNewLine _
         & " LEFT OUTER JOIN TB_ENDERECO_PRODUTO EP ON" & vbNewLine _
         & " EP.COD_ENDERECO_PRODUTO = PE.COD_ENDERECO_PRODUTO" & vbNewLine _
         & " WHERE " & vbNewLine _
         & " ISNULL(PE.FLAG_KIT,'') = 'S' AND " & vbNewLine _
         & " ISNULL(PE.STATUS_PRODUTO,'') = 'A' AND " & vbNewLine _
         & " PE.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine _
         & " ORDER BY PB.DSC_PRODUTO " & vbNewLine

        ' A component row is kept only when its product has a stock row in this store; the WHERE
        ' on PE turns that outer join into a requirement. Unlike the first set, there is no status
        ' or kit-flag filter, and a NULL quantity becomes 0.
        MComand &= " SELECT " & vbNewLine _
            & " K.COD_PRODUTO, " & vbNewLine _
            & " K.COD_KIT, " & vbNewLine _
            & " PB.DSC_PRODUTO, " & vbNewLine _
            & " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine _
            & " ISNULL(K.QTA_PEDIDO,0) AS QTA_PEDIDO " & vbNewLine _
            & " FROM TB_KIT K  " & vbNewLine _
            & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine _
            & " PB.COD_PRODUTO = K.COD_PRODUTO " & vbNewLine _
            & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine _
            & " PE.COD_PRODUTO = K.COD_PRODUTO " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " PE.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine _
            & " ORDER BY COD_KIT " & vbNewLine

        Return MComand

    End Function

    ''' <summary>
    ''' Builds one batch with fourteen result sets for a store and a date range: A2, P2, E2, E3, R01
    ''' to R07, J1, J2 and then the terminal's TB_PAF row. Each block starts with a -- marker, and
    ''' the vbNewLine right after the marker is what ends that SQL comment. Without it, the SELECT
    ''' that follows would be commented out. The function name itself accumulates the text. An empty
    ''' sTerminal removes the terminal filter in every block that has one, and Nothing does the
    ''' same, because VB's &lt;&gt; treats Nothing as equal to an empty string.
    ''' </summary>
    Public Shared Function RegistroPaf(ByVal sCodLoja As String, _
                                       ByVal sDtaInicio As String, _
                                       ByVal sDtaFinal As String, _
                                       ByVal sTerminal As String, _
                                       ByVal sCodProd As String, _
                                       ByVal sDataAtual As String) As String
        Dim DataAuxiliar As Date = Nothing
        Dim Data As New Auxiliares.Data

        ' sDataAtual is parsed once through Auxiliares.Data and formatted back with DToS for the
        ' E2 block. There it is compared with CONVERT(..., 112) output, so DToS must give the
        ' eight-digit yyyymmdd form for the comparison to match. E2 uses this date to choose the
        ' cutoff for QTA_ESTOQUE. When the store has no sale movement on that day, stock comes
        ' from the last line before the previous day. Otherwise it comes from the last line before
        ' that day itself.
        DataAuxiliar = Data.SToD(sDataAtual)

        ' A2: payments summed per day, payment label and document code. Payment codes 4, 9, 10 and
        ' 11 are reported together as 'Prazo', codes 3 and 6 as 'Cartão', and any other code by
        ' its TB_MEIOS_PAGTO description. The sale's terminal type gives the document code: 'N'
        ' becomes '3', 'F' or no type becomes '1', and anything else '2'. Both bounds are compared
        ' with the full datetime, so a final bound without a time part stops at the midnight that
        ' starts that day.
        RegistroPaf = " --A2 " & vbNewLine _
                   & " SELECT " & vbNewLine _
                   & " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) AS DTA_MOVIMENTACAO, " & vbNewLine _
                   & " CASE WHEN P.COD_MEIO_PAGAMENTO IN ('4','9','10','11') THEN 'Prazo' " & _
                   " WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN 'Cartão' " & _
                   " ELSE  MP.DSC_MEIO_PAGTO END AS DSC_MEIO_PAGTO, " & vbNewLine _
                   & " CASE WHEN ISNULL(T.FLG_TIPO_TERMINAL,'F') = 'N' THEN '3'" & _
                   " WHEN ISNULL(T.FLG_TIPO_TERMINAL,'F') = 'F' THEN '1' ELSE '2' END AS COD_DOCUMENTO, " & vbNewLine _
                   & " SUM(VLR_PAGAMENTO) AS VLR_PAGAMENTO " & vbNewLine _
                   & " FROM TB_PAGAMENTOS P  " & vbNewLine _
                   & " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine _
                   & " V.NRO_VENDA = P.NRO_PAGAMENTO AND " & vbNewLine _
                   & " V.DTA_HRA_VENDA = P.DTA_HRA_MOVIMENTACAO AND " & vbNewLine _
                   & " V.COD_LOJA = P.COD_LOJA " & vbNewLine _
                   & " LEFT OUTER JOIN TB_TERMINAL T ON " & vbNewLine _
                   & " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
                   & " T.COD_LOJA = V.COD_LOJA " & vbNewLine _
                   & " LEFT OUTER JOIN TB_TIPO_TERMINAL TT ON " & vbNewLine _
                   & " TT.COD_TIPO_TERMINAL = T.FLG_TIPO_TERMINAL " & vbNewLine _
                   & " LEFT OUTER JOIN TB_MEIOS_PAGTO MP ON " & vbNewLine _
                   & " MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO " & vbNewLine _
                   & " WHERE " & vbNewLine _
                   & " P.DTA_HRA_MOVIMENTACAO >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
                   & " DTA_HRA_MOVIMENTACAO <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
                   & " P.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine
        ' The filter applies to the joined sale, so when a terminal is given, payments that match
        ' no sale row are also left out.
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If

        ' The GROUP BY repeats both CASE expressions word for word, so a change to the label or
        ' code mapping has to be made in both places. Rows are ordered by calendar day.
        RegistroPaf &= " GROUP BY CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112),  " & vbNewLine _
            & "       CASE WHEN P.COD_MEIO_PAGAMENTO IN ('4','9','10','11') THEN 'Prazo' " & _
            " WHEN P.COD_MEIO_PAGAMENTO IN ('3','6') THEN 'Cartão' " & _
            " ELSE  MP.DSC_MEIO_PAGTO END, " & vbNewLine _
             & " 		 CASE WHEN ISNULL(T.FLG_TIPO_TERMINAL,'F') = 'N' THEN '3'" & _
            " WHEN ISNULL(T.FLG_TIPO_TERMINAL,'F') = 'F' THEN '1' ELSE '2' END " & vbNewLine _
             & " ORDER BY CONVERT(DATE,CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112)) " & vbNewLine

        ' P2: register of the active products stocked in this store, with the store's CNPJ, unit
        ' (default 'UN'), principal tax code and rate (defaults 'F' and 0) and sale price. A NULL
        ' or 'S' rounding flag gives 'A' and anything else 'T'. An own-product flag of 'S' gives
        ' 'P' and anything else 'T'.
        RegistroPaf &= " --P2 " & vbNewLine _
             & " SELECT " & vbNewLine _
             & " E.NRO_CNPJ, " & vbNewLine _
             & " PB.COD_PRODUTO, " & vbNewLine _
             & " PB.DSC_PRODUTO, " & vbNewLine _
             & " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine _
             & " CASE WHEN ISNULL(PB.FLAG_ARREDONDAMENTO,'S') = 'S' THEN 'A' ELSE 'T' END FLAG_ARREDONDAMENTO, " & vbNewLine _
             & " CASE WHEN ISNULL(PB.FLAG_PROPRIO,'N') = 'S' THEN 'P' ELSE 'T' END FLAG_PROPRIO, " & vbNewLine _
             & " ISNULL(OP.COD_TRIBUTACAO,'F') AS COD_TRIBUTACAO, " & vbNewLine _
             & " ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine _
             & " PE.VALOR_VENDA " & vbNewLine _
             & " FROM TB_PRODUTO_BASICO PB " & vbNewLine _
             & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine _
             & " PE.COD_PRODUTO = PB.COD_PRODUTO  " & vbNewLine _
             & " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine _
             & " E.COD_LOJA = PE.COD_LOJA " & vbNewLine _
             & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbNewLine _
             & " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbNewLine _
             & " OP.FLG_PRINCIPAL =  'S'  AND " & vbNewLine _
             & " OP.COD_LOJA = PE.COD_LOJA " & vbNewLine _
             & " WHERE " & vbNewLine _
             & " PE.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
             & " ISNULL(PE.STATUS_PRODUTO,'') = 'A' " & vbNewLine
        ' sCodProd is a comma-separated code list that SqlLista turns into quoted literals:
        ' 10,'20' becomes IN ('10','20'). An empty string leaves the block covering all products.
        If sCodProd <> String.Empty Then
            RegistroPaf &= " AND PB.COD_PRODUTO IN (" & SqlLista(sCodProd) & ") " & vbNewLine
        End If
        RegistroPaf &= " ORDER BY PB.DSC_PRODUTO " & vbNewLine

        ' E2: stock per active product. COD_MENSURACAO is '-' only for negative current stock, and
        ' NULL stock falls to '+'. QTA_ESTOQUE2 takes the stock stored on the product's last
        ' movement line dated before the first eight characters of sDtaFinal. When that line was
        ' cancelled, the ordered quantity is added back: stock 8 with quantity 2 gives 10.
        ' sDtaFinal therefore needs at least eight characters, or Substring throws
        ' ArgumentOutOfRangeException.
        RegistroPaf &= " --E2 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " E.NRO_CNPJ, " & vbNewLine _
            & " PB.COD_PRODUTO, " & vbNewLine _
            & " PB.DSC_PRODUTO, " & vbNewLine _
            & " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine _
            & " CASE WHEN QTA_ESTOQUE < 0 THEN '-' ELSE '+' END COD_MENSURACAO, " & vbNewLine _
            & " ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE1, " & vbNewLine _
            & " ISNULL((SELECT TOP 1 CASE WHEN STS_ITEM_MOVIMENTACAO = 'C' THEN (QTD_ESTOQUE + QTD_PEDIDO) ELSE QTD_ESTOQUE END FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO < '" & SqlTexto(sDtaFinal.Substring(0, 8)) & "' AND COD_PRODUTO = PB.COD_PRODUTO AND QTD_ESTOQUE IS NOT NULL ORDER BY DTA_MOVIMENTACAO DESC),0) AS QTA_ESTOQUE2, " & vbNewLine _
            & " CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO WHERE CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Data.DToS(DataAuxiliar) & "' AND COD_LOJA = PE.COD_LOJA AND FLG_MOVIMENTACAO = 'V' ) < 1 THEN " & vbNewLine _
            & "	ISNULL((SELECT TOP 1 CASE WHEN STS_ITEM_MOVIMENTACAO = 'C' THEN (QTD_ESTOQUE + QTD_PEDIDO) ELSE QTD_ESTOQUE END FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO < '" & Data.DToS(DataAuxiliar.AddDays("-1")) & "' AND COD_PRODUTO = PB.COD_PRODUTO AND QTD_ESTOQUE IS NOT NULL ORDER BY DTA_MOVIMENTACAO DESC),0) ELSE " & vbNewLine _
            & "	ISNULL((SELECT TOP 1 CASE WHEN STS_ITEM_MOVIMENTACAO = 'C' THEN (QTD_ESTOQUE + QTD_PEDIDO) ELSE QTD_ESTOQUE END FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO < '" & Data.DToS(DataAuxiliar) & "' AND COD_PRODUTO = PB.COD_PRODUTO AND QTD_ESTOQUE IS NOT NULL ORDER BY DTA_MOVIMENTACAO DESC),0) END  AS QTA_ESTOQUE " & vbNewLine _
            & " FROM TB_PRODUTO_BASICO PB " & vbNewLine _
            & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine _
            & " PE.COD_PRODUTO = PB.COD_PRODUTO  " & vbNewLine _
            & " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine _
            & " E.COD_LOJA = PE.COD_LOJA " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " PE.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
            & " ISNULL(PE.STATUS_PRODUTO,'') = 'A' " & vbNewLine
        ' The same product filter as P2, applied by the same rule.
        If sCodProd <> String.Empty Then
            RegistroPaf &= " AND PB.COD_PRODUTO IN (" & SqlLista(sCodProd) & ") " & vbNewLine
        End If
        RegistroPaf &= " ORDER BY PB.DSC_PRODUTO " & vbNewLine

        ' E3: one row per device configuration (serial, extra-memory flag, type, make and model)
        ' that made sales in the range, with the earliest sale time as DTA_MOVIMENTACAO. Here the
        ' memory flag turns NULL or empty into 'N' but passes any other value through, whereas the
        ' R blocks turn everything except 'S' into 'N'. Sales whose terminal has no TB_PAF row are
        ' grouped together under NULL device fields.
        RegistroPaf &= " --E3 " & vbNewLine _
            & " SELECT  " & vbNewLine _
            & " P.NRO_SERIE, " & vbNewLine _
            & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') = '' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " P.FLG_TIPO, " & vbNewLine _
            & " P.DSC_MARCA, " & vbNewLine _
            & " P.DSC_MODELO, " & vbNewLine _
            & " MIN(I.DTA_MOVIMENTACAO) AS DTA_MOVIMENTACAO " & vbNewLine _
            & " FROM TB_ITENS_MOVIMENTACAO I  " & vbNewLine _
            & " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine _
            & " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine _
            & " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbNewLine _
            & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
            & " P.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " P.COD_TERMINAL = V.COD_TERMINAL " & vbNewLine _
            & " WHERE  " & vbNewLine _
            & "  I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  " & vbNewLine _
            & "  I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine _
            & "  I.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaInicio) & "' AND  " & vbNewLine _
            & "  I.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaFinal) & "' " & vbNewLine
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        RegistroPaf &= " GROUP BY P.NRO_SERIE, " & vbNewLine _
            & "          P.FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " 	        P.FLG_TIPO, " & vbNewLine _
            & " 	        P.DSC_MARCA, " & vbNewLine _
            & " 	        P.DSC_MODELO " & vbNewLine

        ' R01: identification of each TB_PAF device of the store, with the store's CNPJ and state
        ' registration and the stored hash and version. With no terminal given, every device of
        ' the store is listed, in no stated order.
        RegistroPaf &= " --R01 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " P.NRO_SERIE, " & vbNewLine _
            & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') <> 'S' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " P.FLG_TIPO, " & vbNewLine _
            & " P.DSC_MARCA, " & vbNewLine _
            & " P.DSC_MODELO, " & vbNewLine _
            & " P.DSC_VERSAO_SOFTWARE, " & vbNewLine _
            & " P.DTA_INSTALACAO_SOFTWARE, " & vbNewLine _
            & " P.NRO_SEQUENCIAL, " & vbNewLine _
            & " E.NRO_CNPJ, " & vbNewLine _
            & " E.DSC_INSCRICAO_ESTADUAL, " & vbNewLine _
            & " P.COD_MD5, " & vbNewLine _
            & " P.DSC_VERSAO_PAF " & vbNewLine _
            & " FROM TB_PAF P " & vbNewLine _
            & " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine _
            & " E.COD_LOJA = P.COD_LOJA " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " P.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND P.COD_TERMINAL ='" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If

        ' R02: the reductions recorded in TB_ECF for each device of the store within the range,
        ' sorted by date. TB_ECF is outer-joined, but the WHERE conditions on DTA_ECF drop devices
        ' with no reduction in the range. FLG_PARAMETRO is the constant 'N'.
        RegistroPaf &= " --R02 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " P.COD_NACIONAL, " & vbNewLine _
            & " P.NRO_SERIE, " & vbNewLine _
            & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') <> 'S' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " P.DSC_MODELO, " & vbNewLine _
            & " P.NRO_USUARIO, " & vbNewLine _
            & " E.NRO_REDUCAOZ, " & vbNewLine _
            & " E.COO_REDUCAOZ, " & vbNewLine _
            & " E.NRO_REINICIO, " & vbNewLine _
            & " E.DTA_ECF, " & vbNewLine _
            & " E.DTA_REDUCAO, " & vbNewLine _
            & " E.VLR_BRUTO, " & vbNewLine _
            & " 'N' AS FLG_PARAMETRO " & vbNewLine _
            & " FROM TB_PAF P " & vbNewLine _
            & " LEFT OUTER JOIN TB_ECF E ON  " & vbNewLine _
            & " E.COD_LOJA = P.COD_LOJA AND " & vbNewLine _
            & " NRO_TERMINAL = P.COD_TERMINAL " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " P.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
            & " DTA_ECF >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
            & " DTA_ECF <= '" & SqlTexto(sDtaFinal) & "' " & vbNewLine
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND P.COD_TERMINAL ='" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        RegistroPaf &= " ORDER BY E.DTA_ECF " & vbNewLine


        ' R03: item totals per device, reduction counter and day, split by tax code and rate and
        ' by status. Only 'C' counts as cancelled; every other status, NULL included, is reported
        ' as 'Q'. Returned lines are not excluded in this block. The TB_ECF join picks the
        ' reduction of the same terminal whose date converts to the same yyyymmdd day as the item.
        RegistroPaf &= " --R03 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " P.NRO_SERIE, " & vbNewLine _
            & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') <> 'S' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL,  " & vbNewLine _
            & " P.DSC_MODELO, " & vbNewLine _
            & " P.NRO_USUARIO, " & vbNewLine _
            & " E.COO_REDUCAOZ, " & vbNewLine _
            & " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112), " & vbNewLine _
            & " ISNULL(I.COD_TRIBUTACAO,'F') AS COD_TRIBUTACAO,  " & vbNewLine _
            & " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO,  " & vbNewLine _
            & " CASE WHEN ISNULL(I.STS_ITEM_MOVIMENTACAO,'Q') = 'C' THEN 'C' ELSE 'Q' END AS STS_ITEM_MOVIMENTACAO, " & vbNewLine _
            & " SUM(I.VLR_LIQUIDO) AS VLR_LIQUIDO, " & vbNewLine _
            & " SUM(I.VLR_DESC_TOTAL) AS VLR_DESCONTO " & vbNewLine _
            & " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine _
            & " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine _
            & " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbNewLine _
            & " V.NRO_VENDA = I.NRO_MOVIMENTACAO " & vbNewLine _
            & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
            & " P.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " P.COD_TERMINAL = V.COD_TERMINAL " & vbNewLine _
            & " LEFT OUTER JOIN TB_ECF E ON  " & vbNewLine _
            & " E.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " E.NRO_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " CONVERT(VARCHAR,E.DTA_ECF,112) = CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " I.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
            & " I.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
            & " I.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
            & " I.FLG_MOVIMENTACAO = 'V' " & vbNewLine
        ' Here the terminal filter is on the TB_PAF row instead of the sale. With a terminal
        ' given, items of a terminal without a TB_PAF row therefore drop out.
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND P.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        ' Rows are ordered by calendar day and then tax code. Every non-aggregated select
        ' expression appears in the grouping in the same form, and a change to one has to be
        ' mirrored in the other.
        RegistroPaf &= " GROUP BY P.NRO_SERIE, " & vbNewLine _
            & " 		 P.FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " 		 P.DSC_MODELO, " & vbNewLine _
            & " 		 P.NRO_USUARIO, " & vbNewLine _
            & " 		 E.COO_REDUCAOZ, " & vbNewLine _
            & " 		 CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112), " & vbNewLine _
            & "          ISNULL(I.COD_TRIBUTACAO,'F'),  " & vbNewLine _
            & " 		 ISNULL(I.PER_TRIBUTACAO,0),  " & vbNewLine _
            & " 		 CASE WHEN ISNULL(I.STS_ITEM_MOVIMENTACAO,'Q') = 'C' THEN 'C' ELSE 'Q' END  " & vbNewLine _
            & " ORDER BY CONVERT(DATE,CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112)), ISNULL(I.COD_TRIBUTACAO,'F') " & vbNewLine


        ' R04: one row per sale on fiscal terminals (type 'F'), with item totals. VLR_TOTAL is
        ' price times quantity, with a NULL quantity counting as 1. VLR_SUBTOTAL subtracts the
        ' three per-unit discounts times quantity: price 10.00, quantity 3 and a first discount of
        ' 0.50 give 30.00 and 28.50. VLR_DESCONTO_SUBTOTAL sums VLR_DESC_CAIXA. The surcharge
        ' values are fixed at zero, their types at 'V' and the order at 'D'. A sale with status
        ' 'C' gets FLG_CANCELAMENTO 'S'.
        RegistroPaf &= " --R04 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " P.NRO_SERIE, " & vbNewLine _
            & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') <> 'S' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL,  " & vbNewLine _
            & " P.DSC_MODELO, " & vbNewLine _
            & " P.NRO_USUARIO, " & vbNewLine _
            & " V.CCF, " & vbNewLine _
            & " V.COO, " & vbNewLine _
            & " V.DTA_HRA_VENDA, " & vbNewLine _
            & " V.NRO_VENDA, " & vbNewLine _
            & " CONVERT(DECIMAL(14,2), SUM( ISNULL(I.VLR_ITEM,0) * ISNULL(I.QTD_PEDIDO,1) ) ) AS VLR_TOTAL, " & vbNewLine _
            & " CONVERT(DECIMAL(14,2),SUM(VLR_LIQUIDO)) AS VLR_LIQUIDO, " & vbNewLine _
            & " CONVERT(DECIMAL(14,2),SUM( (ISNULL(I.VLR_ITEM,0) * ISNULL(I.QTD_PEDIDO,1)) - ( (ISNULL(I.VLR_DESC_1,0) + ISNULL(I.VLR_DESC_2,0) + ISNULL(I.VLR_DESC_3,0) ) * ISNULL(I.QTD_PEDIDO,1)) )) AS VLR_SUBTOTAL, " & vbNewLine _
            & " CONVERT(DECIMAL(14,2),SUM(ISNULL(VLR_DESC_CAIXA,0))) AS VLR_DESCONTO_SUBTOTAL, " & vbNewLine _
            & " 'V' AS FLG_TIPO_DESCONTO, " & vbNewLine _
            & " CONVERT(DECIMAL(14,2),'0') AS VLR_ACRESCIMO, " & vbNewLine _
            & " 'V' AS FLG_TIPO_ACRESCIMO, " & vbNewLine _
            & " CASE WHEN V.STS_VENDA = 'C' THEN 'S' ELSE 'N' END AS FLG_CANCELAMENTO, " & vbNewLine _
            & " CONVERT(DECIMAL(14,2),'0') AS VLR_ACRESCIMO_CANCELADO, " & vbNewLine _
            & " 'D' AS FLG_ORDEM_APLICACAO , " & vbNewLine _
            & " ISNULL(C.NOME_FANTASIA,'') AS NOME_FANTASIA, " & vbNewLine _
            & " ISNULL(C.CNPJ_CPF,'') AS NRO_CPF " & vbNewLine _
            & " FROM TB_ITENS_MOVIMENTACAO I  " & vbNewLine _
            & " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine _
            & " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine _
            & " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbNewLine _
            & " LEFT OUTER JOIN TB_DADOS_VENDAS DV ON " & vbNewLine _
            & " DV.NRO_VENDA = V.NRO_VENDA AND " & vbNewLine _
            & " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND " & vbNewLine _
            & " DV.COD_LOJA = V.COD_LOJA AND " & vbNewLine _
            & " DV.STS_VENDA = V.STS_VENDA AND " & vbNewLine _
            & " DV.FLG_DADOS_VENDAS ='I' " & vbNewLine _
            & " LEFT OUTER JOIN TB_TERMINAL T ON " & vbNewLine _
            & " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " T.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
            & " P.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " P.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_CLIENTE C ON " & vbNewLine _
            & " C.COD_CLIENTE = DV.COD_CLIENTE " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " V.DTA_HRA_VENDA >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
            & " V.DTA_HRA_VENDA <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
            & " V.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
            & " T.FLG_TIPO_TERMINAL = 'F' AND " & vbNewLine _
            & " I.FLG_MOVIMENTACAO = 'V' " & vbNewLine
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        ' Every non-aggregated column is grouped. The customer name and document come through the
        ' TB_DADOS_VENDAS row flagged 'I', so a sale without that row shows empty customer fields.
        RegistroPaf &= " GROUP BY P.NRO_SERIE, " & vbNewLine _
            & " 		 P.FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " 		 P.DSC_MODELO, " & vbNewLine _
            & " 		 P.NRO_USUARIO, " & vbNewLine _
            & " 		 V.CCF, " & vbNewLine _
            & " 		 V.COO, " & vbNewLine _
            & " 		 V.DTA_HRA_VENDA, " & vbNewLine _
            & " 		 V.NRO_VENDA, " & vbNewLine _
            & " 		 CASE WHEN V.STS_VENDA = 'C' THEN 'S' ELSE 'N' END, " & vbNewLine _
            & " 		 ISNULL(C.NOME_FANTASIA,''), " & vbNewLine _
            & " 		 ISNULL(C.CNPJ_CPF,'') " & vbNewLine _
            & " ORDER BY V.DTA_HRA_VENDA " & vbNewLine

        ' R05: the item lines of sales on fiscal terminals, in order of sale time and then
        ' sequence. VLR_DESCONTO adds the three item discounts and the cashier discount, so 0.50,
        ' 0, 0 and 0.20 give 0.70. A line with status 'C' gets STS_CANCELAMENTO 'S'. A NULL
        ' rounding flag gives 'T' here, while P2 reads NULL as 'S' and gives 'A', so the two
        ' blocks report different flags for such a product.
        RegistroPaf &= " --R05 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " P.NRO_SERIE, " & vbNewLine _
            & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') <> 'S' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " P.DSC_MODELO, " & vbNewLine _
            & " P.NRO_USUARIO, " & vbNewLine _
            & " V.CCF, " & vbNewLine _
            & " V.COO, " & vbNewLine _
            & " I.IDE_SEQFIS, " & vbNewLine _
            & " I.COD_PRODUTO, " & vbNewLine _
            & " I.DSC_PRODUTO, " & vbNewLine _
            & " I.QTD_PEDIDO, " & vbNewLine _
            & " ISNULL(I.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine _
            & " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine _
            & " (ISNULL(VLR_DESC_1,0) +ISNULL(VLR_DESC_2,0) +ISNULL(VLR_DESC_3,0) + ISNULL(VLR_DESC_CAIXA,0)) AS VLR_DESCONTO, " & vbNewLine _
            & " 0 AS VLR_ACRESCIMO, " & vbNewLine _
            & " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbNewLine _
            & " CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'C' THEN 'S' ELSE 'N' END AS STS_CANCELAMENTO, " & vbNewLine _
            & " CASE WHEN PB.FLAG_ARREDONDAMENTO = 'S' THEN 'A' ELSE 'T' END FLG_ARREDONDAMENTO, " & vbNewLine _
            & " CASE WHEN PB.FLAG_PROPRIO = 'S' THEN 'P' ELSE 'T' END AS FLG_PROPRIO, " & vbNewLine _
            & " ISNULL(I.COD_TRIBUTACAO,'F') AS COD_TRIBUTACAO, " & vbNewLine _
            & " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO " & vbNewLine _
            & " FROM TB_ITENS_MOVIMENTACAO I  " & vbNewLine _
            & " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbNewLine _
            & " PB.COD_PRODUTO = I.COD_PRODUTO " & vbNewLine _
            & " LEFT OUTER JOIN TB_VENDAS V ON " & vbNewLine _
            & " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbNewLine _
            & " V.COD_LOJA = I.COD_LOJA AND " & vbNewLine _
            & " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbNewLine _
            & " LEFT OUTER JOIN TB_DADOS_VENDAS DV ON " & vbNewLine _
            & " DV.NRO_VENDA = V.NRO_VENDA AND " & vbNewLine _
            & " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND " & vbNewLine _
            & " DV.COD_LOJA = V.COD_LOJA AND " & vbNewLine _
            & " DV.STS_VENDA = V.STS_VENDA AND " & vbNewLine _
            & " DV.FLG_DADOS_VENDAS ='I' " & vbNewLine _
            & " LEFT OUTER JOIN TB_TERMINAL T ON " & vbNewLine _
            & " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " T.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
            & " P.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " P.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_CLIENTE C ON " & vbNewLine _
            & " C.COD_CLIENTE = DV.COD_CLIENTE " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " V.DTA_HRA_VENDA >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
            & " V.DTA_HRA_VENDA <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
            & " V.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
            & " T.FLG_TIPO_TERMINAL = 'F' AND " & vbNewLine _
            & " I.FLG_MOVIMENTACAO = 'V' " & vbNewLine
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        RegistroPaf &= " ORDER BY V.DTA_HRA_VENDA, I.IDE_SEQFIS " & vbNewLine

        ' R06: non-sale documents from TB_CUPOM in the range, one row per device and counter, with
        ' the latest emission time. The type defaults to 'RG'. GNF is filled only for type 'CN',
        ' GRG only for 'RG' and CDC only for 'CC', with the other two set to 0, so a 'CN' document
        ' with GNF 12 yields 12, 0, 0.
        RegistroPaf &= " --R06 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " P.NRO_SERIE, " & vbNewLine _
            & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') <> 'S' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL,  " & vbNewLine _
            & " P.DSC_MODELO, " & vbNewLine _
            & " P.NRO_USUARIO, " & vbNewLine _
            & " ISNULL(C.COO,0) AS COO, " & vbNewLine _
            & " CASE WHEN ISNULL(C.FLG_TIPO_CUPOM,'RG') = 'CN' THEN ISNULL(C.GNF,0) ELSE 0 END  AS GNF, " & vbNewLine _
            & " CASE WHEN ISNULL(C.FLG_TIPO_CUPOM,'RG') = 'RG' THEN ISNULL(C.GRG,0)  ELSE 0 END AS GRG, " & vbNewLine _
            & " CASE WHEN ISNULL(C.FLG_TIPO_CUPOM,'RG') = 'CC' THEN ISNULL(C.CDC,0) ELSE 0 END AS CDC, " & vbNewLine _
            & " ISNULL(C.FLG_TIPO_CUPOM,'RG') AS FLG_TIPO_CUPOM, " & vbNewLine _
            & " MAX(C.DTA_EMISSAO) AS DTA_EMISSAO " & vbNewLine _
            & " FROM TB_CUPOM C " & vbNewLine _
            & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
            & " P.COD_LOJA = C.COD_LOJA AND " & vbNewLine _
            & " P.COD_TERMINAL = C.COD_TERMINAL " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " C.DTA_EMISSAO >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
            & " C.DTA_EMISSAO <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
            & " C.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND C.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        ' The grouping uses the raw type column, so NULL and 'RG' types form separate groups even
        ' though both display as 'RG'. The ORDER BY DTA_EMISSAO sorts by the MAX alias.
        RegistroPaf &= " GROUP BY P.NRO_SERIE, " & vbNewLine _
            & " 		 P.FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " 		 P.DSC_MODELO, " & vbNewLine _
            & " 		 P.NRO_USUARIO, " & vbNewLine _
            & " 		 C.COO, " & vbNewLine _
            & " 		 CASE WHEN ISNULL(C.FLG_TIPO_CUPOM,'RG') = 'CN' THEN ISNULL(C.GNF,0) ELSE 0 END, " & vbNewLine _
            & " 		 CASE WHEN ISNULL(C.FLG_TIPO_CUPOM,'RG') = 'RG' THEN ISNULL(C.GRG,0)  ELSE 0 END, " & vbNewLine _
            & " 		 CASE WHEN ISNULL(C.FLG_TIPO_CUPOM,'RG') = 'CC' THEN ISNULL(C.CDC,0) ELSE 0 END, " & vbNewLine _
            & " 		 C.FLG_TIPO_CUPOM " & vbNewLine _
            & " ORDER BY DTA_EMISSAO " & vbNewLine

        ' R07: the payments of each sale in the range. The description join folds payment codes 9,
        ' 10 and 11 into 4, and 6 into 3, before looking up TB_MEIOS_PAGTO, which is the same
        ' grouping A2 uses for its labels. A sale with status 'C' or return status 'D' reports
        ' VLR_PAGAMENTO 0, FLG_ESTORNO 'S' and the paid amount as VLR_ESTORNO. A 50.00 payment
        ' thus becomes 0, 'S', 50.00; otherwise it is 50.00, 'N', 0. GNF is fixed at 0.
        RegistroPaf &= " --R07 " & vbNewLine _
         & " SELECT " & vbNewLine _
         & " P.NRO_SERIE, " & vbNewLine _
         & " CASE WHEN ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') <> 'S' THEN 'N' ELSE ISNULL(P.FLG_MEMORIA_ADICIONAL,'N') END AS FLG_MEMORIA_ADICIONAL,  " & vbNewLine _
         & " P.DSC_MODELO, " & vbNewLine _
         & " P.NRO_USUARIO, " & vbNewLine _
         & " ISNULL(V.COO,0) AS COO, " & vbNewLine _
         & " ISNULL(V.CCF,0) AS CCF, " & vbNewLine _
         & " 0 AS GNF, " & vbNewLine _
         & " DSC_MEIO_PAGTO, " & vbNewLine _
         & " CASE WHEN ISNULL(V.STS_VENDA,'') = 'C' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN 0 ELSE ISNULL(PG.VLR_PAGAMENTO,0) END AS VLR_PAGAMENTO, " & vbNewLine _
         & " CASE WHEN ISNULL(V.STS_VENDA,'') = 'C' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN 'S' ELSE 'N' END AS FLG_ESTORNO, " & vbNewLine _
         & " CASE WHEN ISNULL(V.STS_VENDA,'') = 'C' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN ISNULL(PG.VLR_PAGAMENTO,0) ELSE 0 END AS VLR_ESTORNO " & vbNewLine _
         & " FROM TB_VENDAS V " & vbNewLine _
         & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
         & " P.COD_LOJA = V.COD_LOJA AND " & vbNewLine _
         & " P.COD_TERMINAL = V.COD_TERMINAL " & vbNewLine _
         & " LEFT OUTER JOIN TB_TERMINAL T ON " & vbNewLine _
         & " V.COD_TERMINAL = P.COD_TERMINAL AND " & vbNewLine _
         & " V.COD_LOJA = P.COD_LOJA " & vbNewLine _
         & " LEFT OUTER JOIN TB_PAGAMENTOS PG ON " & vbNewLine _
         & " PG.COD_LOJA = V.COD_LOJA AND " & vbNewLine _
         & " PG.DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine _
         & " PG.NRO_PAGAMENTO = V.NRO_VENDA " & vbNewLine _
         & " LEFT OUTER JOIN TB_MEIOS_PAGTO MP ON " & vbNewLine _
         & " MP.COD_MEIO_PAGTO = CASE WHEN PG.COD_MEIO_PAGAMENTO IN ('9','10','11') THEN '4' WHEN PG.COD_MEIO_PAGAMENTO  = '6' THEN '3' ELSE PG.COD_MEIO_PAGAMENTO END " & vbNewLine _
         & " WHERE " & vbNewLine _
         & " V.DTA_HRA_VENDA >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
         & " V.DTA_HRA_VENDA <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
         & " V.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine
        If sTerminal <> String.Empty Then
            RegistroPaf &= " AND V.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        ' The amount is a grouping key and nothing is summed, so two payments of the same method
        ' and amount in one sale come out as a single row. Rows are ordered by COO, with a missing
        ' COO read as 0.
        RegistroPaf &= " GROUP BY P.NRO_SERIE, " & vbNewLine _
            & " 		    P.FLG_MEMORIA_ADICIONAL, " & vbNewLine _
            & " 		    P.DSC_MODELO, " & vbNewLine _
            & " 		    P.NRO_USUARIO, " & vbNewLine _
            & " 		    ISNULL(V.COO,0), " & vbNewLine _
            & " 		    ISNULL(V.CCF,0), " & vbNewLine _
            & " 		    MP.DSC_MEIO_PAGTO, " & vbNewLine _
            & " 		    CASE WHEN ISNULL(V.STS_VENDA,'') = 'C' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN 0 ELSE ISNULL(PG.VLR_PAGAMENTO,0) END, " & vbNewLine _
            & "          CASE WHEN ISNULL(V.STS_VENDA,'') = 'C' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN 'S' ELSE 'N' END, " & vbNewLine _
            & "          CASE WHEN ISNULL(V.STS_VENDA,'') = 'C' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN ISNULL(PG.VLR_PAGAMENTO,0) ELSE 0 END " & vbNewLine _
            & " ORDER BY ISNULL(V.COO,0) " & vbNewLine

        ' J1: the sales in the range that have a numbered note, one row per sale, with the store's
        ' CNPJ, note totals and customer. Model '65' maps to '3', '55' to '2' and any other or
        ' missing model to '1'. Neither this block nor J2 has a terminal filter, so both cover
        ' every terminal of the store.
        RegistroPaf &= " --J1 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " E.NRO_CNPJ, " & vbNewLine _
            & " N.DTA_EMISSAO, " & vbNewLine _
            & " N.VLR_BRUTO, " & vbNewLine _
            & " N.VLR_DESCONTO, " & vbNewLine _
            & " 'V' AS FLG_DESCONTO, " & vbNewLine _
            & " 0 AS VLR_ACRESCIMO, " & vbNewLine _
            & " 'V' AS FLG_ACRESCIMO, " & vbNewLine _
            & " N.VLR_LIQUIDO, " & vbNewLine _
            & " CASE WHEN V.STS_VENDA = 'C' THEN 'S' ELSE 'N' END AS FLG_CANCELAMENTO, " & vbNewLine _
            & " 0 AS VLR_CANCELAMENTO_ACRESCIMO, " & vbNewLine _
            & " 'D' AS FLG_ORDEM, " & vbNewLine _
            & " C.NOME_FANTASIA, " & vbNewLine _
            & " C.CNPJ_CPF, " & vbNewLine _
            & " N.NRO_NOTA, " & vbNewLine _
            & " N.NRO_SERIE, " & vbNewLine _
            & " N.KEY_ELETRONICA, " & vbNewLine _
            & " CASE WHEN ISNULL(N.NRO_MODELO,'') = '65' THEN '3' WHEN ISNULL(N.NRO_MODELO,'') = '55' THEN '2' ELSE '1' END AS NRO_MODELO " & vbNewLine _
            & " FROM TB_VENDAS V " & vbNewLine _
            & " LEFT OUTER JOIN TB_NOTA N ON " & vbNewLine _
            & " N.IDE_NOTA = V.IDE_NOTA " & vbNewLine _
            & " LEFT OUTER JOIN TB_TERMINAL T ON " & vbNewLine _
            & " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " T.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
            & " P.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " P.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_CLIENTE C ON " & vbNewLine _
            & " C.COD_CLIENTE = N.COD_RELACIONA " & vbNewLine _
            & " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine _
            & " E.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " V.DTA_HRA_VENDA >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
            & " V.DTA_HRA_VENDA <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
            & " V.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
            & " N.NRO_NOTA IS NOT NULL AND N.NRO_NOTA <> '' " & vbNewLine

        ' J2: the item lines of the same sales as J1, one row per line. NULL quantities, prices
        ' and discounts read as 0, the unit as 'UN' and the tax as 'F' with rate 0. A sale with no
        ' item rows still yields one row, with IDE_SEQFIS 0.
        RegistroPaf &= " --J2 " & vbNewLine _
            & " SELECT " & vbNewLine _
            & " E.NRO_CNPJ, " & vbNewLine _
            & " N.DTA_EMISSAO, " & vbNewLine _
            & " ISNULL(I.IDE_SEQFIS,0) AS IDE_SEQFIS, " & vbNewLine _
            & " I.COD_PRODUTO , " & vbNewLine _
            & " I.DSC_PRODUTO, " & vbNewLine _
            & " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine _
            & " ISNULL(I.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbNewLine _
            & " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine _
            & " ISNULL(I.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbNewLine _
            & " 0 AS VLR_ACRESCIMO, " & vbNewLine _
            & " ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbNewLine _
            & " ISNULL(I.COD_TRIBUTACAO,'F') AS COD_TRIBUTACAO, " & vbNewLine _
            & " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine _
            & " N.NRO_NOTA, " & vbNewLine _
            & " N.NRO_SERIE, " & vbNewLine _
            & " N.KEY_ELETRONICA, " & vbNewLine _
            & " CASE WHEN ISNULL(N.NRO_MODELO,'') = '65' THEN '3' WHEN ISNULL(N.NRO_MODELO,'') = '55' THEN '2' ELSE '1' END AS NRO_MODELO " & vbNewLine _
            & " FROM TB_VENDAS V " & vbNewLine _
            & " LEFT OUTER JOIN TB_NOTA N ON " & vbNewLine _
            & " N.IDE_NOTA = V.IDE_NOTA " & vbNewLine _
            & " LEFT OUTER JOIN TB_TERMINAL T ON " & vbNewLine _
            & " T.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " T.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
            & " P.COD_TERMINAL = V.COD_TERMINAL AND " & vbNewLine _
            & " P.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_CLIENTE C ON " & vbNewLine _
            & " C.COD_CLIENTE = N.COD_RELACIONA " & vbNewLine _
            & " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbNewLine _
            & " E.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine _
            & " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbNewLine _
            & " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbNewLine _
            & " I.COD_LOJA = V.COD_LOJA " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " V.DTA_HRA_VENDA >= '" & SqlTexto(sDtaInicio) & "' AND " & vbNewLine _
            & " V.DTA_HRA_VENDA <= '" & SqlTexto(sDtaFinal) & "' AND " & vbNewLine _
            & " V.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
            & " N.NRO_NOTA IS NOT NULL AND N.NRO_NOTA <> '' " & vbNewLine

        ' Final result set: the full TB_PAF row of the requested terminal. sTerminal is applied
        ' even when empty, in which case only a row stored with an empty terminal code matches.
        ' This piece ends without a newline, so any block appended after it must begin with its
        ' own separator.
        RegistroPaf &= "SELECT * FROM TB_PAF WHERE COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & _
            " COD_TERMINAL= '" & SqlTexto(sTerminal) & "'"

        Return RegistroPaf
    End Function

    ''' <summary>
    ''' Lists the fiscal terminals (type 'F') of a store ordered by description, with device and
    ''' port settings and the serial stored in TB_PAF as NRO_SERIE_IMPRESSORA. A terminal without a
    ''' TB_PAF row still appears, with that column NULL. sTerminal defaults to empty, which lists
    ''' every such terminal; passing Nothing explicitly fails at the Trim call.
    ''' </summary>
    Public Shared Function Terminal(ByVal sCodLoja As String, Optional ByVal sTerminal As String = "") As String
        Dim MComand As String = " SELECT " & vbNewLine _
         & " T.COD_TERMINAL, " & vbNewLine _
         & " T.COD_LOJA, " & vbNewLine _
         & " T.DSC_TERMINAL, " & vbNewLine _
         & " T.FLG_TIPO_TERMINAL, " & vbNewLine _
         & " T.FLG_IDENTIFICACAO, " & vbNewLine _
         & " T.FLG_REDUCAO, " & vbNewLine _
         & " T.COD_BALANCA, " & vbNewLine _
         & " T.COD_TIPO_PORTAB, " & vbNewLine _
         & " T.IDE_PORTA_BALANCA, " & vbNewLine _
         & " T.COD_GAVETA, " & vbNewLine _
         & " T.COD_TIPO_PORTAG, " & vbNewLine _
         & " T.IDE_PORTA_GAVETA, " & vbNewLine _
         & " T.COD_IMPRESSORA_CHEQUE, " & vbNewLine _
         & " T.COD_TIPO_PORTAC, " & vbNewLine _
         & " T.IDE_PORTA_CHEQUE, " & vbNewLine _
         & " T.COD_IMPRESSORA_FISCAL, " & vbNewLine _
         & " T.IDE_PORTA, " & vbNewLine _
         & " T.COD_TIPO_PORTA, " & vbNewLine _
         & " T.FLG_ARQUIVO_TEXTO, " & vbNewLine _
         & " T.QTD_VIAS_CUPOM, " & vbNewLine _
         & " T.DTA_ULT_ALTERACAO, " & vbNewLine _
         & " T.NRO_SERIE, " & vbNewLine _
         & " T.NRO_MODELO, " & vbNewLine _
         & " T.FLG_TIPO, " & vbNewLine _
         & " P.NRO_SERIE AS NRO_SERIE_IMPRESSORA " & vbNewLine _
         & " FROM TB_TERMINAL T " & vbNewLine _
         & " LEFT OUTER JOIN TB_PAF P ON " & vbNewLine _
         & " P.COD_LOJA = T.COD_LOJA AND " & vbNewLine _
         & " P.COD_TERMINAL = T.COD_TERMINAL" & vbNewLine _
         & " WHERE " & vbNewLine _
         & " T.FLG_TIPO_TERMINAL = 'F' AND " & vbNewLine _
         & " T.COD_LOJA = '" & SqlTexto(sCodLoja) & "'"
        ' The WHERE text above ends without a newline, which is why each appended piece begins
        ' with a space. Keep that leading space when adding conditions.
        If sTerminal.Trim <> String.Empty Then
            MComand &= " AND T.COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine
        End If
        MComand &= " ORDER BY DSC_TERMINAL " & vbNewLine


        Return MComand
    End Function

    ''' <summary>
    ''' Builds a three-set batch: the company header, the terminal's TB_PAF row, and one row per
    ''' customer document with the first and last sale time and the total sale value in the range.
    ''' The terminal selects only the TB_PAF row; the sales totals cover every terminal of the
    ''' store. Both date bounds are inclusive and compared with DTA_HRA_VENDA as given.
    ''' </summary>
    Public Shared Function VendaCpf(ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sTerminal As String, ByVal sCPF As String) As String
        Dim MComand As String = " SELECT " & vbNewLine _
             & " DSC_RAZAO_SOCIAL, " & vbNewLine _
             & " NRO_CNPJ, " & vbNewLine _
             & " DSC_INSCRICAO_ESTADUAL, " & vbNewLine _
             & " '' AS DSC_INSCRICAO_MUNICIPAL " & vbNewLine _
             & " FROM TB_EMPRESAS " & vbNewLine _
             & " WHERE " & vbNewLine _
             & " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbNewLine

        ' Unlike DadosPaf, this list also includes DTA_VERSAO_ECF. An empty terminal matches only
        ' a TB_PAF row stored with an empty code.
        MComand &= " SELECT " & vbNewLine _
             & " COD_LOJA, " & vbNewLine _
             & " COD_TERMINAL, " & vbNewLine _
             & " NRO_SERIE, " & vbNewLine _
             & " FLG_TIPO, " & vbNewLine _
             & " DSC_MARCA, " & vbNewLine _
             & " DSC_MODELO, " & vbNewLine _
             & " DSC_VERSAO_SOFTWARE, " & vbNewLine _
             & " DTA_INSTALACAO_SOFTWARE, " & vbNewLine _
             & " NRO_SEQUENCIAL, " & vbNewLine _
             & " NRO_CNPJ_DESENVOLVEDOR, " & vbNewLine _
             & " DSC_ESTADUAL_DESENVOLVEDOR, " & vbNewLine _
             & " DSC_MUNICIPAL_DESENVOLVEDOR, " & vbNewLine _
             & " DSC_DENOMINACAO_DESENVOLVEDORA, " & vbNewLine _
             & " COD_MD5, " & vbNewLine _
             & " DSC_VERSAO_REQUESITO, " & vbNewLine _
             & " FLG_MEMORIA_ADICIONAL, " & vbNewLine _
             & " NRO_USUARIO, " & vbNewLine _
             & " NRO_LAUDO_PAF, " & vbNewLine _
             & " DSC_LAUDO_PAF, " & vbNewLine _
             & " DTA_VERSAO_PAF, " & vbNewLine _
             & " COD_NACIONAL, " & vbNewLine _
             & " DSC_VERSAO_ECF, " & vbNewLine _
             & " DSC_VERSAO_PAF, " & vbNewLine _
             & " DTA_VERSAO_ECF, " & vbNewLine _
             & " DTA_ULT_ALTERACAO " & vbNewLine _
             & " FROM TB_PAF " & vbNewLine _
             & " WHERE " & vbNewLine _
             & " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine _
             & " COD_TERMINAL = '" & SqlTexto(sTerminal) & "' " & vbNewLine

        ' Sales are grouped on the customer document, with a missing customer counted as empty
        ' text. Totals are converted to DECIMAL(12,2), so sales of 10.00 and 15.50 for one
        ' document give a single row of 25.50. DTA_GERACAO is the server's current time when the
        ' statement runs.
        MComand &= " SELECT " & vbNewLine _
            & " ISNULL(C.CNPJ_CPF,'') AS CNPJ_CPF, " & vbNewLine _
            & " MIN(V.DTA_HRA_VENDA) AS DTA_PRIMEIRO, " & vbNewLine _
            & " MAX(V.DTA_HRA_VENDA) AS DTA_ULTIMO, " & vbNewLine _
            & " GETDATE() AS DTA_GERACAO, " & vbNewLine _
            & " CONVERT(DECIMAL(12,2),SUM(V.VLR_VENDA)) AS VLR_TOTAL_VDA " & vbNewLine _
            & " FROM TB_VENDAS V " & vbNewLine _
            & " LEFT OUTER JOIN TB_DADOS_VENDAS DV ON " & vbNewLine _
            & " DV.NRO_VENDA = V.NRO_VENDA AND " & vbNewLine _
            & " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND " & vbNewLine _
            & " DV.COD_LOJA = V.COD_LOJA AND " & vbNewLine _
            & " DV.STS_VENDA = V.STS_VENDA " & vbNewLine _
            & " LEFT OUTER JOIN TB_CLIENTE C ON " & vbNewLine _
            & " C.COD_CLIENTE = DV.COD_CLIENTE " & vbNewLine _
            & " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON " & vbNewLine _
            & " CS.COD_CLIENTE = DV.COD_CLIENTE AND " & vbNewLine _
            & " CS.COD_CONSUMIDOR = DV.COD_CONSUMIDOR " & vbNewLine _
            & " WHERE " & vbNewLine _
            & " V.DTA_HRA_VENDA >= '" & SqlTexto(sDtInicio) & "' AND " & vbNewLine _
            & " V.DTA_HRA_VENDA <= '" & SqlTexto(sDtFinal) & "' AND " & vbNewLine _
            & " V.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbNewLine
        ' The WHERE above ends in AND, so exactly one of these two conditions must follow. A given
        ' document limits the report to that document. An empty one lists every sale whose
        ' customer has a non-empty document.
        If sCPF <> String.Empty Then
            MComand &= " ISNULL(C.CNPJ_CPF,'') = '" & SqlTexto(sCPF) & "' " & vbNewLine
        Else
            MComand &= " ISNULL(C.CNPJ_CPF,'') <> '' " & vbNewLine
        End If


        ' Grouping and ordering use the same ISNULL expression as the select, so each document
        ' appears once, in ascending text order.
        MComand &= " GROUP BY ISNULL(C.CNPJ_CPF,'') " & vbNewLine _
            & " ORDER BY ISNULL(C.CNPJ_CPF,'') ASC " & vbNewLine

        Return MComand

    End Function

#End Region

End Class
