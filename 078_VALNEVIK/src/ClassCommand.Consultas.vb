' Builds SQL Server command text for sales, fiscal-coupon, client, product-demand, commission and
' occurrence tables, and returns it as strings without running anything, so the caller executes
' each result. Text arguments are passed through EscapaLiteral before they are placed inside
' quoted literals. Numbers are formatted straight into the text. Optional filters share one
' convention: an empty string leaves that condition out. Many reads carry NOLOCK hints, so they do
' not wait on other sessions' locks and may see rows that are not yet committed; several builders
' return an empty string if building fails.
Partial Public Class ClassCommand

    ''' <summary>
    ''' Returns a single T-SQL batch that first sets date variables and then runs the main SELECT,
    ''' so it must be sent as one command. The result lists a store's sales from sDtVenda on, with
    ''' the matching TB_CFEC coupon columns. sDtFinal, when given, caps the sale date. bCancel adds
    ''' a second set of rows chosen by DTA_ULT_ALTERACAO instead of sale date.
    ''' </summary>
    Public Shared Function BuscaVendaTeste(sNroVenda As String, sDtVenda As String, sCodLoja As String, Optional ByVal sDtFinal As String = "", Optional ByVal bCancel As Boolean = False) As String
        Dim sql As String

        ' Quotes are doubled before these values go inside the quoted literals that follow;
        ' sNroVenda is handled separately by an integer conversion.
        sCodLoja = EscapaLiteral(sCodLoja)
        sDtVenda = EscapaLiteral(sDtVenda)
        sDtFinal = EscapaLiteral(sDtFinal)
        sql = " DECLARE @DTVDA VARCHAR(20), @DTVDAI VARCHAR(20)" & vbCrLf
        sql += " DECLARE @dtDTVDA datetime, @dtDTVDAI datetime" & vbCrLf
        sql += " " & vbCrLf
        ' @dtDTVDA becomes the latest sale time at or after sDtVenda among sales with STS_VENDA =
        ' 'C'; MAX over no rows gives NULL, so it stays NULL when there is no such sale.
        sql += " SELECT" & vbCrLf
        sql += "    @dtDTVDA = " & vbCrLf
        sql += "       (" & vbCrLf
        sql += "          SELECT " & vbCrLf
        sql += "                max(V.DTA_HRA_VENDA) " & vbCrLf
        sql += "             FROM " & vbCrLf
        sql += "                TB_VENDAS V WITH (NOLOCK)" & vbCrLf
        sql += "             LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I WITH (NOLOCK) ON" & vbCrLf
        sql += "                V.COD_LOJA = I.COD_LOJA AND " & vbCrLf
        sql += "                V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbCrLf
        sql += "                V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbCrLf
        sql += "             WHERE " & vbCrLf
        sql += "                V.STS_VENDA = 'C' AND " & vbCrLf
        sql += "                V.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf
        sql += "                V.DTA_HRA_VENDA >= '" & sDtVenda & "' " & vbCrLf
        sql += "             -- ORDER BY V.DTA_HRA_VENDA DESC " & vbCrLf
        sql += "       ) " & vbCrLf
        sql += " " & vbCrLf
        ' @dtDTVDAI is the same maximum without the status filter, so whenever both are set it is
        ' never earlier than @dtDTVDA.
        sql += " SELECT" & vbCrLf
        sql += "    @dtDTVDAI = " & vbCrLf
        sql += "       (" & vbCrLf
        sql += "          SELECT " & vbCrLf
        sql += "                max(V.DTA_HRA_VENDA) " & vbCrLf
        sql += "             FROM " & vbCrLf
        sql += "                TB_VENDAS V (NOLOCK)" & vbCrLf
        sql += "             LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbCrLf
        sql += "                V.COD_LOJA = I.COD_LOJA AND " & vbCrLf
        sql += "                V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbCrLf
        sql += "                V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbCrLf
        sql += "             WHERE" & vbCrLf
        sql += "                V.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf
        sql += "                V.DTA_HRA_VENDA >= '" & sDtVenda & "' " & vbCrLf
        sql += "             --ORDER BY V.DTA_HRA_VENDA DESC " & vbCrLf
        sql += "       ) " & vbCrLf
        sql += " " & vbCrLf
        ' Both maxima only consider sales at or after sDtVenda, so @dtDTVDA is NULL, later than
        ' sDtVenda, or equal to it. In the first two cases @DTVDA takes sDtVenda. Only an exact
        ' match leaves @DTVDA NULL, and the next block then fills it from @dtDTVDA.
        sql += " IF (@dtDTVDA IS NULL OR @dtDTVDA = '') " & vbCrLf
        sql += " BEGIN " & vbCrLf
        sql += "    SELECT @DTVDA = '" & sDtVenda & "' " & vbCrLf
        sql += " END " & vbCrLf
        sql += " ELSE IF(@dtDTVDA > CONVERT(DATETIME,'" & sDtVenda & "')) " & vbCrLf
        sql += " BEGIN " & vbCrLf
        sql += "    SELECT @DTVDA = '" & sDtVenda & "' " & vbCrLf
        sql += " END " & vbCrLf
        sql += " " & vbCrLf
        ' Styles 112 and 108 give yyyymmdd and hh:mi:ss, joined by a space, which SQL Server reads
        ' back as a datetime; fractional seconds are lost in the round trip.
        sql += " IF (@DTVDA = '' OR @DTVDA IS NULL) " & vbCrLf
        sql += " begin " & vbCrLf
        sql += "    set @DTVDA = " & vbCrLf
        sql += "       CONVERT(VARCHAR,@dtDTVDA, 112) + ' ' + " & vbCrLf
        sql += "       CONVERT(VARCHAR,@dtDTVDA, 108) " & vbCrLf
        sql += " END " & vbCrLf
        ' @DTVDAI is formatted the same way. If no sale matched at all, the NULL pieces make the
        ' whole string NULL under the default concatenation setting, and comparisons against it in
        ' the main query then never hold.
        sql += " set @DTVDAI = " & vbCrLf
        sql += "    CONVERT(VARCHAR,@dtDTVDAI, 112) + ' ' + " & vbCrLf
        sql += "    CONVERT(VARCHAR,@dtDTVDAI, 108) " & vbCrLf
        sql += " " & vbCrLf

        ' Missing counters and amounts are replaced with '0' or 0, so readers need not handle NULL
        ' for those columns. The outer join to TB_CFEC keeps sales that have no coupon row, with
        ' NULL coupon columns.
        sql += " SELECT " & vbCrLf
        sql += " V.NRO_VENDA, " & vbCrLf
        sql += " V.DTA_HRA_VENDA, " & vbCrLf
        sql += " V.COD_LOJA, " & vbCrLf
        sql += " V.STS_VENDA, " & vbCrLf
        sql += " V.COD_CAIXA, " & vbCrLf
        sql += " V.FLG_COMISSAO, " & vbCrLf
        sql += " ISNULL(V.COO, '0') AS COO, " & vbCrLf
        sql += " ISNULL(V.CCF, '0') AS CCF, " & vbCrLf
        sql += " V.PER_FATURA, " & vbCrLf
        sql += " V.PER_DSC_CAIXA, " & vbCrLf
        sql += " V.VLR_VENDA, " & vbCrLf
        sql += " V.FLG_NOTA, " & vbCrLf
        sql += " V.FLG_TIPO, " & vbCrLf
        sql += " ISNULL(V.VLR_TROCA, 0) AS VLR_TROCA, " & vbCrLf
        sql += " V.STS_DEVOLUCAO, " & vbCrLf
        sql += " V.COD_ENTREGADOR, " & vbCrLf
        sql += " V.DTA_LIBERADO, " & vbCrLf
        sql += " V.DTA_RECEBIDO, " & vbCrLf
        sql += " ISNULL(V.VLR_TROCO, 0) AS VLR_TROCO, " & vbCrLf
        sql += " V.COD_TERMINAL, " & vbCrLf
        sql += " V.IDE_NOTA, " & vbCrLf
        sql += " V.NRO_ORCAMENTO, " & vbCrLf
        sql += " V.DTA_ORCAMENTO, " & vbCrLf
        sql += " V.COD_USUARIO_LIBERADO, " & vbCrLf
        sql += " V.COD_USUARIO_RECEBIDO, " & vbCrLf
        sql += " ISNULL(V.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf
        sql += " ISNULL(V.VLR_SERVICO,0) AS VLR_SERVICO, " & vbCrLf
        sql += " ISNULL(V.PER_SERVICO,0) AS PER_SERVICO, " & vbCrLf
        sql += " ISNULL(V.NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO, " & vbCrLf
        sql += " ISNULL(V.NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA, " & vbCrLf
        sql += " V.COD_TIPO_FRETE, " & vbCrLf
        sql += " V.FLG_TIPO_SERVICO, " & vbCrLf
        sql += " C.KEY_ACESSO, " & vbCrLf
        sql += " C.NRO_FABRICACAO, " & vbCrLf
        sql += " C.NRO_CONTROLE, " & vbCrLf
        sql += " ISNULL(V.VLR_IMPOSTO,0) AS VLR_IMPOSTO " & vbCrLf
        sql += " FROM TB_VENDAS V (NOLOCK)  LEFT OUTER JOIN TB_CFEC C (NOLOCK) On " & vbCrLf
        sql += " C.COD_LOJA = V.COD_LOJA And " & vbCrLf
        sql += " C.DTA_HRA_VENDA = V.DTA_HRA_VENDA And " & vbCrLf
        sql += " C.NRO_VENDA = V.NRO_VENDA " & vbCrLf
        sql += " WHERE " & vbCrLf
        ' This parenthesis opens the store-and-date group, which is closed after the optional end
        ' date, so the OR added in cancel mode is not absorbed into these AND conditions.
        sql += " (V.COD_LOJA = '" + sCodLoja + "' "
        ' An empty sale number drops this filter. Otherwise Convert.ToInt32 throws on non-numeric
        ' text or on a value outside Int32 range, before any SQL is returned. The converted number
        ' has no quote characters, so it needs no escaping.
        If sNroVenda <> String.Empty Then
            ' The text already holds WHERE from the variable subqueries and the main clause, so
            ' this check and the matching ones below always append AND.
            If sql.IndexOf("WHERE") >= 0 Then
                sql += " AND "
            Else
                sql += " WHERE "
            End If
            sql += " CONVERT(BIGINT,V.NRO_VENDA) >= '" & Convert.ToInt32(sNroVenda) & "' " & vbCrLf
        End If
        ' With a start date, a sale qualifies if it is at or after the start, or at or after
        ' @DTVDAI. In cancel mode a batch variable replaces the literal start date.
        If sDtVenda <> String.Empty Then
            If sql.IndexOf("WHERE") >= 0 Then
                sql += " AND "
            Else
                sql += " WHERE "
            End If
            If bCancel Then
                sql += " (V.DTA_HRA_VENDA >= @dtVda OR V.DTA_HRA_VENDA >= @DTVDAI) " & vbCrLf
            Else
                sql += "  (V.DTA_HRA_VENDA >= '" + sDtVenda + "' OR V.DTA_HRA_VENDA >= @DTVDAI) " & vbCrLf
            End If
        Else
            ' Without a start date, the sales are limited to the server's current day by comparing
            ' yyyymmdd strings; this relies on the store condition already being open inside the
            ' parenthesis.
            sql += " AND  CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = CONVERT(VARCHAR,GETDATE(),112) "
        End If

        ' The end bound is inclusive. A value with no time part means midnight, so later sales on
        ' that day fall outside it.
        If sDtFinal <> String.Empty Then
            If sql.IndexOf("WHERE") >= 0 Then
                sql += " AND "
            Else
                sql += " WHERE "
            End If
            sql += "  (V.DTA_HRA_VENDA <= '" + sDtFinal + "') " & vbCrLf
        End If
        sql += ")" & vbCrLf

        ' In cancel mode, a second group joined with OR returns the store's sales whose last
        ' change lies between sDtVenda and the optional sDtFinal, whatever their sale date or
        ' number.
        If bCancel AndAlso sDtVenda <> String.Empty Then
            sql += " OR ( V.COD_LOJA = '" & sCodLoja & "' AND V.DTA_ULT_ALTERACAO >= '" & sDtVenda & "' "
            If sDtFinal <> String.Empty Then
                sql += " AND V.DTA_ULT_ALTERACAO <= '" & sDtFinal & "'"
            End If
            sql += ")" & vbCrLf
        End If

        ' Ascending sale time puts the oldest qualifying sale first.
        sql += " ORDER BY V.DTA_HRA_VENDA "

        BuscaVendaTeste = sql
    End Function
    ''' <summary>
    ''' Returns a batch that inserts a card entry into TB_BANCO only when no row with FLG_TIPO 'A'
    ''' already has this description, so running it twice adds one row. Existence is checked by
    ''' DSC_BANCO, not by COD_BANCO, so a new code with an existing description inserts nothing. Any
    ''' exception while the text is built yields an empty string, which the caller must treat as
    ''' nothing to run.
    ''' </summary>
    Public Shared Function Cartao(ByVal sDscCartao As String, ByVal sBanco As String, ByVal sCGCPF As String) As String
        Dim sSql As String
        Try
            sDscCartao = EscapaLiteral(sDscCartao)
            sBanco = EscapaLiteral(sBanco)
            sCGCPF = EscapaLiteral(sCGCPF)
            sSql = " IF NOT EXISTS (SELECT DSC_BANCO FROM TB_BANCO (NOLOCK) WHERE DSC_BANCO = '" & sDscCartao & "' AND FLG_TIPO = 'A')" & vbCrLf & _
            " BEGIN " & vbCrLf & _
            "     INSERT INTO TB_BANCO ( " & vbCrLf & _
            "                 COD_BANCO, " & vbCrLf & _
            "                 STS_BANCO, " & vbCrLf & _
            "                 FLG_TIPO, " & vbCrLf & _
            "                 DSC_BANCO, " & vbCrLf & _
            "                 NRO_CGCPF) " & vbCrLf & _
            "                 VALUES( " & vbCrLf & _
            "                 '" & sBanco & "', " & vbCrLf & _
            "                 'A', " & vbCrLf & _
            "                 'A', " & vbCrLf & _
            "                 '" & sDscCartao & "', " & vbCrLf & _
            "                 '" & sCGCPF & "') " & vbCrLf & _
            " END " & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql
    End Function
    ''' <summary>
    ''' Lists a store's fiscal-coupon rows from TB_CFEC ordered by sale number, optionally limited
    ''' to one day, with a missing discount shown as 0.
    ''' </summary>
    Public Shared Function CFEC(ByVal sLoja As String, ByVal sData As String) As String
        Dim sql As String
        sLoja = EscapaLiteral(sLoja)
        sData = EscapaLiteral(sData)
        sql = " SELECT " & vbCrLf & _
        " COD_LOJA, " & vbCrLf & _
        " DTA_HRA_VENDA, " & vbCrLf & _
        " NRO_FABRICACAO, " & vbCrLf & _
        " NRO_VENDA, " & vbCrLf & _
        " NRO_SERIE, " & vbCrLf & _
        " NRO_MODELO, " & vbCrLf & _
        " NRO_CONTROLE, " & vbCrLf & _
        " KEY_ACESSO, " & vbCrLf & _
        " NRO_PROTOCOLO, " & vbCrLf & _
        " NRO_CNPJ, " & vbCrLf & _
        " ISNULL(VLR_DESC,0) AS VLR_DESC, " & vbCrLf & _
        " STS_CFEC, " & vbCrLf & _
        " NRO_CANCELAMENTO, " & vbCrLf & _
        " KEY_CANCELAMENTO, " & vbCrLf & _
        " DTA_CANCELAMENTO " & vbCrLf & _
        " FROM TB_CFEC (NOLOCK) " & vbCrLf & _
        " WHERE " & vbCrLf & _
        " COD_LOJA = '" & sLoja & "' " & vbCrLf
        ' sData is compared with the yyyymmdd text of the sale time, so it must be given in that
        ' exact form to match anything; an empty value returns every coupon of the store.
        If sData <> String.Empty Then
            sql += " AND CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & sData & "' " & vbCrLf
        End If
        sql += " ORDER BY NRO_VENDA " & vbCrLf


        CFEC = sql
    End Function
    ''' <summary>
    ''' Returns active clients with their group, sector and one contact's details, optionally
    ''' limited to a window on DTA_ALTERACAO, ordered by trade name.
    ''' </summary>
    Public Shared Function Cliente(sDtInicio As String, ByVal sDtFinal As String) As String
        Dim sql As String
        sDtInicio = EscapaLiteral(sDtInicio)
        sDtFinal = EscapaLiteral(sDtFinal)
        ' A client is returned only if STATUS_CLIENTE is 'A' and both CNPJ_CPF and NOME_LOGRADOURO
        ' are neither NULL nor empty. The contact join uses the contact type of the client's
        ' earliest-changed contact (TOP 1 ordered ascending by DTA_ULT_ALTERACAO). Because the
        ' joins are outer, clients with no contact, group or sector still appear, with NULLs in
        ' those columns.
        sql = " SELECT " & vbCrLf & _
        " C.COD_CLIENTE, " & vbCrLf & _
        " C.COD_LOJA, " & vbCrLf & _
        " C.RAZAO_SOCIAL, " & vbCrLf & _
        " C.CNPJ_CPF, " & vbCrLf & _
        " C.NOME_FANTASIA, " & vbCrLf & _
        " C.NRO_CEP, " & vbCrLf & _
        " C.NOME_LOGRADOURO, " & vbCrLf & _
        " C.NRO_IMOVEL, " & vbCrLf & _
        " C.COMPLEMENTO, " & vbCrLf & _
        " C.BAIRRO, " & vbCrLf & _
        " C.MUNICIPIO, " & vbCrLf & _
        " C.UF, " & vbCrLf & _
        " C.PAIS, " & vbCrLf & _
        " C.DTA_INCLUSAO, " & vbCrLf & _
        " C.INSC_ESTADUAL, " & vbCrLf & _
        " C.COD_TIPO_DOCUMENTO, " & vbCrLf & _
        " C.NRO_DOCUMENTO, " & vbCrLf & _
        " C.COD_GRUPO, " & vbCrLf & _
        " C.COD_SETOR, " & vbCrLf & _
        " C.COD_TIPO_CLIENTE, " & vbCrLf & _
        " C.STATUS_CLIENTE, " & vbCrLf & _
        " C.DTA_VENCIMENTO, " & vbCrLf & _
        " C.DIAS_CARENCIA, " & vbCrLf & _
        " C.PERCT_FATURA, " & vbCrLf & _
        " C.DESCONTO, " & vbCrLf & _
        " C.COD_TIPO_DESCONTO, " & vbCrLf & _
        " C.COD_LIMITADOR_DESCONTO, " & vbCrLf & _
        " C.COD_PROMOCAO, " & vbCrLf & _
        " C.COD_SOBREPOSICAO_DESCONTO, " & vbCrLf & _
        " C.JUROS_DIA, " & vbCrLf & _
        " C.ENCARGOS, " & vbCrLf & _
        " C.FLAG_LIMITE_CREDITO, " & vbCrLf & _
        " ISNULL(C.VLR_LIMITE_CREDITO,0) AS VLR_LIMITE_CREDITO, " & vbCrLf & _
        " C.FLAG_VALOR_CORRIGIDO, " & vbCrLf & _
        " C.FLAG_DEBITO_CUPOM, " & vbCrLf & _
        " C.DIAS_BACKUP, " & vbCrLf & _
        " C.COD_RESPONSAVEL, " & vbCrLf & _
        " C.COMISSAO_VENDA, " & vbCrLf & _
        " C.COMISSAO_ENTREGA, " & vbCrLf & _
        " C.FLAG_TICKET_SIMPLIFICADO, " & vbCrLf & _
        " C.SENHA, " & vbCrLf & _
        " C.NRO_FONE, " & vbCrLf & _
        " C.NRO_FAX, " & vbCrLf & _
        " C.NRO_CELULAR, " & vbCrLf & _
        " C.NRO_DDD, " & vbCrLf & _
        " C.DTA_NASCIMENTO, " & vbCrLf & _
        " C.FLAG_FIXA_PROMOCAO, " & vbCrLf & _
        " C.FLAG_MILHAGEM, " & vbCrLf & _
        " C.COD_USER, " & vbCrLf & _
        " C.DTA_ALTERACAO, " & vbCrLf & _
        " C.FLAG_SEXO, " & vbCrLf & _
        " C.FLAG_GERA_COD_DEPENDENTE, " & vbCrLf & _
        " C.COD_EXTERNO, " & vbCrLf & _
        " C.FLG_PBM, " & vbCrLf & _
        " C.DSC_EXTERNO, " & vbCrLf & _
        " C.DSC_PARAMETRO, " & vbCrLf & _
        " C.COD_FABRICANTE, " & vbCrLf & _
        " C.COD_PBM, " & vbCrLf & _
        " CO.DSC_CONTATO, " & vbCrLf & _
        " CO.NOME_CONTATO, " & vbCrLf & _
        " G.DSC_GRUPO, " & vbCrLf & _
        " S.DSC_SETOR " & vbCrLf & _
        " FROM TB_CLIENTE C (NOLOCK) " & vbCrLf & _
        " LEFT OUTER JOIN TB_CONTATO CO (NOLOCK) ON " & vbCrLf & _
        " CO.COD_CLIENTE = C.COD_CLIENTE AND " & vbCrLf & _
        " CO.COD_TIPO_CONTATO = (SELECT TOP 1 COD_TIPO_CONTATO FROM TB_CONTATO (NOLOCK) WHERE COD_CLIENTE = C.COD_CLIENTE ORDER BY DTA_ULT_ALTERACAO)" & vbCrLf & _
        " LEFT OUTER JOIN TB_GRUPO G (NOLOCK) ON " & vbCrLf & _
        " G.COD_GRUPO = C.COD_GRUPO " & vbCrLf & _
        " LEFT OUTER JOIN TB_SETOR S (NOLOCK) ON " & vbCrLf & _
        " S.COD_SETOR = C.COD_SETOR " & vbCrLf & _
        " WHERE " & vbCrLf & _
        " STATUS_CLIENTE = 'A' AND " & vbCrLf & _
        " C.CNPJ_CPF IS NOT NULL AND " & vbCrLf & _
        " C.CNPJ_CPF <> '' AND " & vbCrLf & _
        " C.NOME_LOGRADOURO IS NOT NULL AND " & vbCrLf & _
        " C.NOME_LOGRADOURO <> '' " & vbCrLf

        ' Both bounds are inclusive and independent. For example, passing only sDtInicio returns
        ' every qualifying client changed since that moment.
        If sDtInicio <> String.Empty Then
            sql += " AND C.DTA_ALTERACAO >= '" & sDtInicio & "' "
        End If

        If sDtFinal <> String.Empty Then
            sql += " AND C.DTA_ALTERACAO <= '" & sDtFinal & "' "
        End If

        sql += " ORDER BY NOME_FANTASIA " & vbCrLf

        Cliente = sql
    End Function
    ''' <summary>
    ''' Reads the collation name of column NRO_TITULO in table TB_TITULO_VENDA from the catalog
    ''' views. The filter on T.NAME makes the outer join act as an inner one, so the result is empty
    ''' when that table or column does not exist.
    ''' </summary>
    Public Shared Function Collate() As String
        Dim sql As String
        sql = " SELECT " & vbCrLf & _
        " COLLATION_NAME " & vbCrLf & _
        " FROM SYS.COLUMNS C  " & vbCrLf & _
        " LEFT OUTER JOIN SYS.TABLES T ON " & vbCrLf & _
        " T.OBJECT_ID = C.OBJECT_ID " & vbCrLf & _
        " WHERE " & vbCrLf & _
        " C.NAME = 'NRO_TITULO' AND " & vbCrLf & _
        " T.NAME = 'TB_TITULO_VENDA' " & vbCrLf

        Collate = sql
    End Function
    ''' <summary>
    ''' Lists the store's ABC-curve rows ordered by IDE_ABC, with a missing PER_ABC shown as 0.
    ''' </summary>
    Public Shared Function Curva(ByVal sLoja As String) As String
        Dim sql As String
        sLoja = EscapaLiteral(sLoja)
        sql = " SELECT " & vbCrLf & _
        " COD_LOJA, " & vbCrLf & _
        " IDE_ABC, " & vbCrLf & _
        " FLG_ABC, " & vbCrLf & _
        " ISNULL(PER_ABC,0) AS PER_ABC " & vbCrLf & _
        " FROM TB_CURVAS (NOLOCK) " & vbCrLf & _
        " WHERE " & vbCrLf & _
        " COD_LOJA = '" & sLoja & "' " & vbCrLf & _
        " ORDER BY IDE_ABC " & vbCrLf
        Curva = sql
    End Function
    ''' <summary>
    ''' Returns, for each product with an active stock row in sLoja, the calculated demand, the last
    ''' sale date, the server time, and four quantity sums. The WHERE on PE makes the outer join
    ''' behave as an inner one, so products without a stock row for the store are not listed.
    ''' iDiaEsp is an integer written directly into the text as a day count.
    ''' </summary>
    Public Shared Function Demanda(ByVal sLoja As String, ByVal sData As String, ByVal sFinal As String, ByVal iDiaEsp As Integer) As String
        Dim Sql As String
        sLoja = EscapaLiteral(sLoja)
        sData = EscapaLiteral(sData)
        sFinal = EscapaLiteral(sFinal)
        ' A sale counts as sold when neither STS_DEVOLUCAO nor STS_VENDA is 'D', and as returned
        ' when either one is 'D'. Only items with FLG_MOVIMENTACAO 'V' are summed, and each sum
        ' defaults to 0. The first pair covers sData to sFinal. The second pair covers the 60 days
        ' up to the product's last sale and is forced to 0 when that last sale is on or before
        ' sFinal and more than iDiaEsp days old. For example, with iDiaEsp 30 and a last sale 45
        ' days ago, both are 0.
        Sql = " SELECT " & vbCrLf & _
        " PB.COD_PRODUTO, " & vbCrLf & _
        " PB.DSC_PRODUTO, " & vbCrLf & _
        " ISNULL(PE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf & _
        " PE.DTA_ULTIMA_VENDA, " & vbCrLf & _
        " GETDATE() AS DTA_ATUAL," & vbCrLf & _
        " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf & _
        " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf & _
        " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf & _
        " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf & _
        " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf & _
        " 							   WHERE " & vbCrLf & _
        " 							   (V.STS_DEVOLUCAO IS NULL OR " & vbCrLf & _
        " 							   V.STS_DEVOLUCAO <> 'D') AND " & vbCrLf & _
        "                         V.STS_VENDA <> 'D' AND " & vbCrLf & _
        " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbCrLf & _
        "                         V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbCrLf & _
        " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
        " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf & _
        "                         I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_VENDIDA, " & vbCrLf & _
        " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf & _
        " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf & _
        " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf & _
        " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf & _
        " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf & _
        " 							   WHERE " & vbCrLf & _
        " 							   ((V.STS_DEVOLUCAO IS NOT NULL AND " & vbCrLf & _
        " 							   V.STS_DEVOLUCAO = 'D') OR V.STS_VENDA = 'D') AND " & vbCrLf & _
        " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbCrLf & _
        "                         V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbCrLf & _
        " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
        " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf & _
        "                         I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_DEVOLVIDA, " & vbCrLf & _
        " CASE WHEN PE.DTA_ULTIMA_VENDA <= convert(date,'" & sFinal & "') AND DATEDIFF(DAY,PE.DTA_ULTIMA_VENDA,GETDATE()) > " & iDiaEsp & " THEN 0 ELSE ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf & _
        " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf & _
        " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf & _
        " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf & _
        " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf & _
        " 							   WHERE " & vbCrLf & _
        " 							   (V.STS_DEVOLUCAO IS NULL OR " & vbCrLf & _
        " 							   V.STS_DEVOLUCAO <> 'D') AND " & vbCrLf & _
        "                         V.STS_VENDA <> 'D' AND " & vbCrLf & _
        " 							   V.DTA_HRA_VENDA >= DATEADD(DAY,-60,PE.DTA_ULTIMA_VENDA) AND " & vbCrLf & _
        "                         V.DTA_HRA_VENDA <= PE.DTA_ULTIMA_VENDA AND " & vbCrLf & _
        " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
        " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf & _
        "                         I.FLG_MOVIMENTACAO = 'V'),0) END AS QTD_ULT_VENDIDA, " & vbCrLf & _
        " CASE WHEN PE.DTA_ULTIMA_VENDA <= convert(date,'" & sFinal & "') AND DATEDIFF(DAY,PE.DTA_ULTIMA_VENDA,GETDATE()) > " & iDiaEsp & " THEN 0 ELSE ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf & _
        " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf & _
        " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf & _
        " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf & _
        " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf & _
        " 							   WHERE " & vbCrLf & _
        " 							   ((V.STS_DEVOLUCAO IS NOT NULL AND " & vbCrLf & _
        " 							   V.STS_DEVOLUCAO = 'D') OR V.STS_VENDA = 'D') AND " & vbCrLf & _
        " 							   V.DTA_HRA_VENDA >= DATEADD(DAY,-60,PE.DTA_ULTIMA_VENDA) AND " & vbCrLf & _
        "                         V.DTA_HRA_VENDA <= PE.DTA_ULTIMA_VENDA AND " & vbCrLf & _
        " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
        " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf & _
        "                         I.FLG_MOVIMENTACAO = 'V'),0) END AS QTD_ULT_DEVOLVIDA " & vbCrLf & _
        " FROM TB_PRODUTO_BASICO PB " & vbCrLf & _
        " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf & _
        " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
        " WHERE " & vbCrLf & _
        " PE.COD_LOJA = '" & sLoja & "' AND " & vbCrLf & _
        " PE.STATUS_PRODUTO = 'A' " & vbCrLf & _
        " ORDER BY PB.DSC_PRODUTO " & vbCrLf

        Demanda = Sql
    End Function
    ''' <summary>
    ''' Returns a batch that updates both demand figures of one product in one store. It changes
    ''' nothing when no TB_PRODUTO_ESTOQUE row exists for that pair, because it never inserts.
    ''' </summary>
    Public Shared Function Demanda(sCodLoja As String, ByVal sCodProduto As String, ByVal dDemandac As Decimal, ByVal dDemandaf As Decimal) As String
        Try
            sCodLoja = EscapaLiteral(sCodLoja)
            sCodProduto = EscapaLiteral(sCodProduto)
            ' Decimal.ToString follows the current culture, so a comma decimal separator is
            ' swapped for the dot SQL expects; for example, 12,5 becomes 12.5. No group separators
            ' appear in the default format.
            Return " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE (NOLOCK)  WHERE  COD_PRODUTO = '" + sCodProduto + "' AND  COD_LOJA = '" + sCodLoja + "') " & vbCrLf & _
            " BEGIN " & vbCrLf & _
            "       UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
            "       QTA_DEMANDA_CALCULADA = " & dDemandac.ToString.Replace(",", ".") & ", " & vbCrLf & _
            "       QTA_DEMANDA_INFORMADA = " & dDemandaf.ToString.Replace(",", ".") & " " & vbCrLf & _
            "       WHERE " & vbCrLf & _
            "       COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
            "       COD_LOJA = '" & sCodLoja & "' " & vbCrLf & _
            " END " & vbCrLf
        Catch ex As Exception
            ' Unlike the builders that return an empty string, this one rethrows, keeping the
            ' original message after an "Erro Demanda" line.
            Throw New Exception("Erro Demanda" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns one row per calendar day, as yyyymmdd text, on which the store has at least one sale
    ''' from sData onward. An exception while building yields an empty string.
    ''' </summary>
    Public Shared Function DiasTrabalhados(ByVal sLoja As String, ByVal sData As String) As String
        Dim sql As String
        sLoja = EscapaLiteral(sLoja)
        sData = EscapaLiteral(sData)
        Try
            ' " 00:00:00" is appended to sData, so sData must be a date without a time part, or
            ' the resulting literal will not convert.
            sql = " SELECT " & vbCrLf & _
                " CONVERT(VARCHAR, DTA_HRA_VENDA,112) AS DATA   " & vbCrLf & _
                " FROM TB_VENDAS (NOLOCK) " & vbCrLf & _
                " WHERE  DTA_HRA_VENDA >= '" & sData & " 00:00:00' AND " & vbCrLf & _
                " COD_LOJA='" & sLoja & "'" & vbCrLf & _
                " GROUP BY COD_LOJA, CONVERT(VARCHAR, DTA_HRA_VENDA,112)" & vbCrLf

        Catch ex As Exception
            sql = String.Empty
        End Try

        DiasTrabalhados = sql
    End Function
    ''' <summary>
    ''' Same per-day list as the single-date overload, bounded by sDtInicial and sDtFinal, both
    ''' inclusive. An exception while building yields an empty string.
    ''' </summary>
    Public Shared Function DiasTrabalhados(ByVal sLoja As String, ByVal sDtInicial As String, ByVal sDtFinal As String) As String
        Dim sql As String
        sLoja = EscapaLiteral(sLoja)
        sDtInicial = EscapaLiteral(sDtInicial)
        sDtFinal = EscapaLiteral(sDtFinal)
        Try
            ' Unlike the other reads here, this one has no NOLOCK hint on TB_VENDAS. An sDtFinal
            ' given without a time means midnight, so that day's later sales are left out.
            sql = " SELECT " & vbCrLf & _
                " CONVERT(VARCHAR, DTA_HRA_VENDA,112) AS DATA   " & vbCrLf & _
                " FROM TB_VENDAS  " & vbCrLf & _
                " WHERE  DTA_HRA_VENDA >= '" & sDtInicial & "' AND " & vbCrLf & _
                " DTA_HRA_VENDA <= '" & sDtFinal & "' AND " & vbCrLf & _
                " COD_LOJA='" & sLoja & "'" & vbCrLf & _
                " GROUP BY COD_LOJA, CONVERT(VARCHAR, DTA_HRA_VENDA,112)" & vbCrLf

        Catch ex As Exception
            sql = String.Empty
        End Try

        DiasTrabalhados = sql
    End Function
    ''' <summary>
    ''' Returns the number of one arbitrary sale of the store within the inclusive window. Only
    ''' whether a row comes back matters, so TOP 1 is used without ORDER BY; an empty result means
    ''' there were no sales in that window.
    ''' </summary>
    Public Shared Function ExisteVda(scodloja As String, sDtInicio As String, ByVal sDtFinal As String) As String
        Dim sSql As String
        scodloja = EscapaLiteral(scodloja)
        sDtInicio = EscapaLiteral(sDtInicio)
        sDtFinal = EscapaLiteral(sDtFinal)
        sSql = " SELECT TOP 1 " & vbCrLf & _
        " NRO_VENDA " & vbCrLf & _
        " FROM TB_VENDAS (NOLOCK) " & vbCrLf & _
        " WHERE  COD_LOJA = '" + scodloja + "' AND " & vbCrLf & _
        " DTA_HRA_VENDA >= '" & sDtInicio & "' AND " & vbCrLf & _
        " DTA_HRA_VENDA <= '" & sDtFinal & "' " & vbCrLf

        ExisteVda = sSql
    End Function
    ''' <summary>
    ''' Reads the store's DTA_FATURAMENTO from TB_EMPRESAS. The pieces are joined with spaces, not
    ''' line breaks, so the text is a single line.
    ''' </summary>
    Public Shared Function Faturamento(ByVal sCodLoja As String) As String
        Dim Sql As String
        sCodLoja = EscapaLiteral(sCodLoja)
        Sql = " SELECT " & _
        " DTA_FATURAMENTO " & _
        " FROM TB_EMPRESAS (NOLOCK) " & _
        " WHERE " & _
        " COD_LOJA = '" & sCodLoja & "'"

        Faturamento = Sql
    End Function
    ''' <summary>
    ''' Returns an INSERT that logs sMsg in TB_OCORRENCIA for the store at sDtOcor, with the change
    ''' time taken from the server clock. An exception while building yields an empty string.
    ''' </summary>
    Public Shared Function GravaOcorrencia(ByVal sDtOcor As String, ByVal sCodLoja As String, ByVal sMsg As String) As String
        Dim sql As String
        sDtOcor = EscapaLiteral(sDtOcor)
        sCodLoja = EscapaLiteral(sCodLoja)
        sMsg = EscapaLiteral(sMsg)
        Try
            ' The occurrence type is fixed to 'U', and COD_RELACIONADO repeats the store code.
            sql = " INSERT INTO TB_OCORRENCIA( " & vbCrLf & _
            " DSC_OCORRENCIA, " & vbCrLf & _
            " DTA_OCORRENCIA, " & vbCrLf & _
            " COD_LOJA, " & vbCrLf & _
            " COD_TIPO_OCORRENCIA, " & vbCrLf & _
            " COD_RELACIONADO, " & vbCrLf & _
            " DTA_ULT_ALTERACAO, " & vbCrLf & _
            " COD_USUARIO) " & vbCrLf & _
            " VALUES( " & vbCrLf & _
            "'" & sMsg & "', " & vbCrLf & _
            " '" & sDtOcor & "', " & vbCrLf & _
            " '" & sCodLoja & "', " & vbCrLf & _
            " 'U', " & vbCrLf & _
            " '" & sCodLoja & "', " & vbCrLf & _
            " GETDATE(), " & vbCrLf & _
            " 'null' ) " & vbCrLf
        Catch ex As Exception
            sql = String.Empty
        End Try

        GravaOcorrencia = sql
    End Function
    ''' <summary>
    ''' Returns each system user's per-line commission percentage from their commission group,
    ''' keeping only percentages above 0, which also drops users whose group has no line rows. The
    ''' user, product line and store filters are each optional.
    ''' </summary>
    Public Shared Function GrupoComissao(ByVal sCodVen As String, ByVal sCodLinha As String, ByVal sCodLoja As String) As String
        Dim sql As String
        sCodVen = EscapaLiteral(sCodVen)
        sCodLinha = EscapaLiteral(sCodLinha)
        sCodLoja = EscapaLiteral(sCodLoja)
        sql = " SELECT " & vbCrLf & _
        " U.COD_USUARIO_SISTEMA, " & vbCrLf & _
        " L.COD_LINHA_PRODUTO, " & vbCrLf & _
        " L.COD_LOJA, " & vbCrLf & _
        " ISNULL(L.VL_PERC_COMISSAO,0) VL_PERC_COMISSAO " & vbCrLf & _
        " FROM TB_USUARIO_SISTEMA U (NOLOCK) " & vbCrLf & _
        " LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA L (NOLOCK) ON " & vbCrLf & _
        " L.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO " & vbCrLf & _
        " WHERE " & vbCrLf & _
        " ISNULL(L.VL_PERC_COMISSAO,0) > 0 "
        ' The base text already contains WHERE, so each non-empty filter is appended with AND. An
        ' empty value leaves that filter out; for example, passing only sCodLoja lists every user
        ' and line for that store.
        If sCodVen <> String.Empty Then
            If sql.IndexOf("WHERE") < 0 Then
                sql += " WHERE " & vbCrLf & _
                " U.COD_USUARIO_SISTEMA = '" & sCodVen & "'"
            Else
                sql += " AND " & vbCrLf & _
                " U.COD_USUARIO_SISTEMA = '" & sCodVen & "'"
            End If
        End If
        If sCodLinha <> String.Empty Then
            If sql.IndexOf("WHERE") < 0 Then
                sql += " WHERE " & vbCrLf & _
                " L.COD_LINHA_PRODUTO = '" & sCodLinha & "' "
            Else
                sql += " AND " & vbCrLf & _
                " L.COD_LINHA_PRODUTO = '" & sCodLinha & "' "
            End If
        End If
        If sCodLoja <> String.Empty Then
            If sql.IndexOf("WHERE") < 0 Then
                sql += " WHERE " & vbCrLf & _
                " L.COD_LOJA = '" & sCodLoja & "' "
            Else
                sql += " AND " & vbCrLf & _
                " L.COD_LOJA = '" & sCodLoja & "' "
            End If
        End If

        GrupoComissao = sql
    End Function
    ''' <summary>
    ''' Doubles each single quote so the value cannot close the literal it is placed in; for
    ''' example, it's becomes it''s. Nothing becomes an empty string, so callers that check for
    ''' empty treat a missing value as an omitted filter.
    ''' </summary>
    Private Shared Function EscapaLiteral(ByVal sValor As String) As String
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function
End Class
