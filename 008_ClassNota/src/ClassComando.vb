' Builds T-SQL command text for the note module and returns it as strings, without opening any
' connection. The covered tables include TB_NOTA, the TB_NFE number control, stock and lot
' movements, and fiscal-rule, recipient and carrier lookups. Builders use two styles. Some leave
' @name placeholders that the caller must bind. Others embed caller values as quoted literals,
' passing them through SqlTexto. Most builders wrap their work in Try and return an empty string
' when an exception occurs, so callers must treat an empty result as "no command". The movement
' header builder selects the number it assigned, and the item and lot builders take a movement
' number as @nromov.
Imports Auxiliares.Publicas

''' <summary>
''' Holds no fields. Every member is Shared and returns command text, so calls do not depend on each
''' other or on instance order.
''' </summary>
Public Class ClassComando

    ''' <summary>
    ''' Lets a caller value sit inside a '...' literal. A Nothing value becomes an empty string, and
    ''' each single quote is doubled so the value cannot close the literal early. For example, it's
    ''' becomes it''s. No other character is changed, so % and _ still act as wildcards wherever the
    ''' result lands inside a LIKE pattern.
    ''' </summary>
    Private Shared Function SqlTexto(sValor As String) As String
        Return If(sValor, "").Replace("'", "''")
    End Function

    Public Shared Function AtualizaNfe() As String
        Dim sTxtSql As String

        Try
            sTxtSql = "UPDATE TB_NFE SET " & vbCrLf &
                       " STS_NFE = @STSNFE, " & vbCrLf &
                       " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA, " & " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " COD_LOJA = @CODLOJA AND " & " " & vbCrLf &
                      " NRO_NFE = @NRONFE AND " & vbCrLf &
                      " NRO_SERIE = @NROSERIE AND " & vbCrLf &
                      " NRO_MODELO = @NROMODELO " & vbCrLf

        Catch ex As Exception
            ' Callers see an empty string here as the failure result. Every Try-wrapped builder in
            ' this class follows the same convention.
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Upserts a TB_NFE row. It first updates the status of the row keyed by number, store, series
    ''' and model, then inserts that key when no row was updated. The parameters are the same as in
    ''' AtualizaNfe. The text opens no transaction, so the update and insert run as separate
    ''' statements inside whatever transaction the caller supplies.
    ''' </summary>
    Public Shared Function AtualizaDadosNFe() As String
        Dim sTxtSql As String = ""

        Try
            ' UPDLOCK takes update locks on the rows it reads. SERIALIZABLE also locks the key
            ' range, so the missing key stays blocked for other writers while the lock is held.
            ' Without a surrounding transaction, those locks end with this UPDATE statement.
            sTxtSql &=
                " update tb_nfe with (updlock,serializable) set " & vbCrLf &
                "    sts_nfe = @stsnfe, " & vbCrLf &
                "    cod_usuario_sistema = @codusuariosistema, " & vbCrLf &
                "    dta_ult_alteracao = getdate() " & vbCrLf &
                " where " & vbCrLf &
                "    nro_nfe = @nronfe and " & vbCrLf &
                "    cod_loja = @codloja and " & vbCrLf &
                "    nro_serie = @nroserie and " & vbCrLf &
                "    nro_modelo = @nromodelo " & vbCrLf &
                " " & vbCrLf

            ' @@ROWCOUNT reflects only the statement just before it. It must therefore follow the
            ' UPDATE directly: any statement placed between them would reset the count and break
            ' the choice between update and insert.
            sTxtSql &= " if @@rowcount = 0 " & " begin " & vbCrLf

            ' Runs only when the update matched nothing. It inserts the same key and status
            ' values, and stamps DTA_ULT_ALTERACAO with the server clock as the update does.
            sTxtSql &=
                "    insert into " & vbCrLf &
                "       tb_nfe" & vbCrLf &
                "          ( " & vbCrLf &
                "             nro_nfe, " & vbCrLf &
                "             cod_loja , " & vbCrLf &
                "             sts_nfe, " & vbCrLf &
                "             nro_serie, " & vbCrLf &
                "             nro_modelo, " & vbCrLf &
                "             cod_usuario_sistema, " & vbCrLf &
                "             dta_ult_alteracao" & vbCrLf &
                "          ) " & vbCrLf &
                "       values " & vbCrLf &
                "          (" & vbCrLf &
                "             @nronfe, " & vbCrLf &
                "             @codloja , " & vbCrLf &
                "             @stsnfe, " & vbCrLf &
                "             @nroserie, " & vbCrLf &
                "             @nromodelo, " & vbCrLf &
                "             @codusuariosistema, " & vbCrLf &
                "             getdate()" & vbCrLf &
                "          )" & vbCrLf

            sTxtSql &=
                " end " & vbCrLf &
                " " & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function AtualizaNota() As String
        Dim sTxtSql As String

        Try
            sTxtSql = "UPDATE TB_NOTA Set " & vbCrLf &
                       "  FLAG_SITUACAO = @FLAGSITUACAO, " & vbCrLf &
                       "  COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA,  " & " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                       " WHERE " & vbCrLf &
                       "  COD_LOJA = @CODLOJA And " & " " & vbCrLf &
                       "  IDE_NOTA = @IDENOTA "

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Lists every TB_CONFIGURACAO row of one store, one row per section and key. The store code is
    ''' embedded as a literal through SqlTexto, so Nothing becomes COD_LOJA = ''. This builder has
    ''' no Try block.
    ''' </summary>
    Public Shared Function Configuracao(sCodLoja As String) As String
        Dim sTxtSql As String

        sTxtSql = " Select " & vbCrLf &
                  " COD_LOJA, " & vbCrLf &
                  " DSC_SECAO, " & vbCrLf &
                  " DSC_CHAVE, " & vbCrLf &
                  " FLG_TIPO, " & vbCrLf &
                  " DSC_VALOR, " & vbCrLf &
                  " COD_TERMINAL " & vbCrLf &
                  " FROM TB_CONFIGURACAO " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Finds IDE_NOTA for a note by store, related code, note date, CNPJ and note number. All five
    ''' values are embedded as quoted literals, so the text needs no bound parameters. It yields as
    ''' many rows as TB_NOTA has for that combination.
    ''' </summary>
    Public Shared Function PegaIdeNota(sLoja As String, sCodRelaciona As String, sDtaNota As String, sCnpj As String, sNota As String) As String
        Dim sTxtSql As String

        Try
            ' sDtaNota is compared to DTA_HRA_NOTA as a string literal. The server converts it
            ' using its own date format settings, so the caller must pass text in a form the
            ' server reads as the exact stored date and time.
            sTxtSql = "SELECT IDE_NOTA FROM TB_NOTA" & vbCrLf &
                      " WHERE " & vbCrLf &
                      "  COD_LOJA = '" & SqlTexto(sLoja) & "' AND " & " " & vbCrLf &
                      "  COD_RELACIONA = '" & SqlTexto(sCodRelaciona) & "' AND " & vbCrLf &
                      "  DTA_HRA_NOTA = '" & SqlTexto(sDtaNota) & "' AND " & vbCrLf &
                      "  NRO_CNPJ ='" & SqlTexto(sCnpj) & "' AND" & vbCrLf &
                      "  NRO_NOTA='" & SqlTexto(sNota) & "'"

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function InsertMovimentacaoEstoque()
        Dim sTxtSql

        ' The local starts as an empty string so that the &= below appends to text rather than to
        ' Nothing.
        sTxtSql = ""

        ' The next number is the store's highest nro_movimentacao cast to bigint, plus one. For
        ' example, highest 41 gives 42, and a store with no rows gets ISNULL(...,0)+1 = 1. UPDLOCK
        ' inside the explicit transaction keeps the rows it read locked until COMMIT, so two
        ' concurrent runs for one store do not read the same maximum. A result that is NULL, not
        ' positive, or above the 15-digit bound skips the insert and is replaced by -999999, which
        ' the final SELECT returns to the caller in place of a number. NRO_NOTA, NRO_PEDIDO and
        ' NRO_TRANSLOJA are written as empty strings, and DTA_HRA_NOTA reuses @dtamovimentacao.
        sTxtSql &= " begin transaction " & vbCrLf &
                   " declare @nromovimentacao bigint " & vbCrLf &
                   " " & vbCrLf &
                   " select @nromovimentacao = " & vbCrLf &
                   " isnull(max(cast(nro_movimentacao as bigint)), 0) + 1 " & vbCrLf &
                   " from tb_movimentacao with (updlock) " & vbCrLf &
                   " where " & vbCrLf &
                   " cod_loja = @codloja " & vbCrLf &
                   " " & vbCrLf &
                   " if ( " & vbCrLf &
                   "       (@nromovimentacao is null) or " & vbCrLf &
                   "       (@nromovimentacao <= 0) or " & vbCrLf &
                   "       (@nromovimentacao > 999999999999999) " & vbCrLf &
                   "    ) " & vbCrLf &
                   " begin " & vbCrLf &
                   "    set @nromovimentacao = -999999 " & vbCrLf &
                   " end " & vbCrLf &
                   " else begin " & vbCrLf &
                   " INSERT INTO TB_MOVIMENTACAO " & vbCrLf &
                   " ( " & vbCrLf &
                   " NRO_MOVIMENTACAO, " & vbCrLf &
                   " DTA_MOVIMENTACAO, " & vbCrLf &
                   " COD_LOJA, " & vbCrLf &
                   " DSC_MOVIMENTACAO, " & vbCrLf &
                   " COD_USUARIO, " & vbCrLf &
                   " NRO_NOTA, " & vbCrLf &
                   " DTA_HRA_NOTA, " & vbCrLf &
                   " FLG_OPERACAO, " & vbCrLf &
                   " VLR_OPERACAO, " & vbCrLf &
                   " NRO_PEDIDO, " & vbCrLf &
                   " COD_OCORRENCIA_ESTOQUE, " & vbCrLf &
                   " NRO_TRANSLOJA, " & vbCrLf &
                   " DTA_ULT_ALTERACAO " & vbCrLf &
                   " ) " & vbCrLf &
                   " VALUES " & vbCrLf &
                   " ( " & vbCrLf &
                   " @nromovimentacao, " & vbCrLf &
                   " @dtamovimentacao, " & vbCrLf &
                   " @codloja, " & vbCrLf &
                   " @dscmovimentacao, " & vbCrLf &
                   " @codusuario, " & vbCrLf &
                   " '', " & vbCrLf &
                   " @dtamovimentacao, " & vbCrLf &
                   " @flgoperacao, " & vbCrLf &
                   " @vlroperacao, " & vbCrLf &
                   " '', " & vbCrLf &
                   " @codocorrenciaestoque, " & vbCrLf &
                   " '', " & vbCrLf &
                   " getdate() " & vbCrLf &
                   " ) " & vbCrLf &
                   " end " & vbCrLf &
                   " " & vbCrLf &
                   " select @nromovimentacao as nro_movimentacao " & vbCrLf &
                   " commit " & vbCrLf &
                   " " & vbCrLf

        Return sTxtSql
    End Function

    Public Shared Function InsertMovimentacaoEstoqueProduto() As Object
        Dim sTxtSql

        sTxtSql = ""

        ' @primeiroproduto is set here but never declared in the text, so the caller must bind it
        ' as a parameter even though its value is overwritten. The existence test runs before the
        ' INSERT, so the new row never counts itself. If any item of the same store and product
        ' has dta_movimentacao between @dtamovimentacaoi and @dtamovimentacaof, both ends
        ' included, FLG_PRIMEIRO becomes 'N'; otherwise it becomes 'S'. UPDLOCK holds the rows
        ' read by the test.
        sTxtSql &= " if exists( " & vbCrLf &
                   "       select top 1 " & vbCrLf &
                   "             cod_produto " & vbCrLf &
                   "          from tb_itens_movimentacao with (updlock) " & vbCrLf &
                   "          where " & vbCrLf &
                   "             cod_loja = @codloja and " & vbCrLf &
                   "             cod_produto = @codproduto and " & vbCrLf &
                   "             dta_movimentacao >= @dtamovimentacaoi and " & vbCrLf &
                   "             dta_movimentacao <= @dtamovimentacaof " & vbCrLf &
                   "    ) " & vbCrLf &
                   " begin " & vbCrLf &
                   "    set @primeiroproduto = 'N' " & vbCrLf &
                   " end " & vbCrLf &
                   " else " & vbCrLf &
                   " begin " & vbCrLf &
                   "    set @primeiroproduto = 'S' " & vbCrLf &
                   " end " & vbCrLf &
                   " " & vbCrLf &
                   " INSERT INTO TB_ITENS_MOVIMENTACAO " & vbCrLf &
                   " ( " & vbCrLf &
                   " COD_LOJA, " & vbCrLf &
                   " VLR_COMPRA, " & vbCrLf &
                   " NRO_LOTE, " & vbCrLf &
                   " DTA_FABRICACAO, " & vbCrLf &
                   " DTA_VENCIMENTO, " & vbCrLf &
                   " NRO_CGCPF, " & vbCrLf &
                   " NRO_MOVIMENTACAO, " & vbCrLf &
                   " NRO_CFOP, " & vbCrLf &
                   " COD_PRODUTO, " & vbCrLf &
                   " QTD_PEDIDO, " & vbCrLf &
                   " VLR_ITEM, " & vbCrLf &
                   " VLR_DESC_TOTAL, " & vbCrLf &
                   " VLR_BASE, " & vbCrLf &
                   " VLR_SUBSTITUICAO, " & vbCrLf &
                   " VLR_IPI, " & vbCrLf &
                   " PER_TRIBUTACAO, " & vbCrLf &
                   " COD_TRIBUTACAO, " & vbCrLf &
                   " DSC_PRODUTO, " & vbCrLf &
                   " COD_UNIDADE, " & vbCrLf &
                   " COD_SITUACAO, " & vbCrLf &
                   " VLR_LIQUIDO, " & vbCrLf &
                   " VLR_ICMS, " & vbCrLf &
                   " DTA_MOVIMENTACAO, " & vbCrLf &
                   " FLG_MOVIMENTACAO, " & vbCrLf &
                   " IDE_SEQFIS, " & vbCrLf &
                   " QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                   " QTD_ESTOQUE, " & vbCrLf &
                   " FLG_OPERACAO, " & vbCrLf &
                   " VLR_PMU, " & vbCrLf &
                   " FLG_PRIMEIRO, " & vbCrLf &
                   " FLG_CONTROLE, " & vbCrLf &
                   " PER_SITUACAO, " & vbCrLf &
                   " DSC_CLASSIFICACAO, " & vbCrLf &
                   " COD_MVA, " & vbCrLf &
                   " COD_COFINS, " & vbCrLf &
                   " FLG_COFINS, " & vbCrLf &
                   " COD_PIS, " & vbCrLf &
                   " FLG_PIS, " & vbCrLf &
                   " QTD_EMBALAGEM, " & vbCrLf &
                   " VLR_DESPESAS, " & vbCrLf &
                   " VLR_BASE_RETIDA, " & vbCrLf &
                   " VLR_BASEST, " & vbCrLf &
                   " DTA_ULT_ALTERACAO " & vbCrLf &
                   " ) " & vbCrLf &
                   " VALUES " & vbCrLf &
                   " ( " & vbCrLf &
                   " @codloja, " & vbCrLf &
                   " @vlrcompra, " & vbCrLf &
                   " @nrolote, " & vbCrLf &
                   " @lotedtfab, " & vbCrLf &
                   " @lotedtvenc, " & vbCrLf &
                   " @nrocnpj, " & vbCrLf &
                   " @nromov, " & vbCrLf &
                   " @cfop, " & vbCrLf &
                   " @codproduto, " & vbCrLf &
                   " @qtdpedido, " & vbCrLf &
                   " @vlritem, " & vbCrLf &
                   " @vlrdesctotal, " & vbCrLf &
                   " @vlrbase, " & vbCrLf &
                   " @vlrsubstituicao, " & vbCrLf &
                   " @vlripi, " & vbCrLf &
                   " @pertrib, " & vbCrLf &
                   " @codtrib, " & vbCrLf &
                   " @dscproduto, " & vbCrLf &
                   " @coduni, " & vbCrLf &
                   " @codsit, " & vbCrLf &
                   " @vlrliquido, " & vbCrLf &
                   " @vlricms, " & vbCrLf &
                   " @dtmov, " & vbCrLf &
                   " @flgmov, " & vbCrLf &
                   " @ideseq, " & vbCrLf &
                   " @qtdestoqueanterior, " & vbCrLf &
                   " @qtdestoquefinalidade, " & vbCrLf &
                   " @flgoperacao, " & vbCrLf &
                   " @vlrpmu, " & vbCrLf &
                   " @primeiroproduto, " & vbCrLf &
                   " @flgcontrole, " & vbCrLf &
                   " @persituacao, " & vbCrLf &
                   " @dscclassif, " & vbCrLf &
                   " @codmva, " & vbCrLf &
                   " @codcofins, " & vbCrLf &
                   " @flgcofins, " & vbCrLf &
                   " @codpis, " & vbCrLf &
                   " @flgpis, " & vbCrLf &
                   " @qtdemb, " & vbCrLf &
                   " @vlrdespesas, " & vbCrLf &
                   " @vlrbaseret, " & vbCrLf &
                   " @vlrbasest, " & vbCrLf &
                   " getdate() " & vbCrLf &
                   " )" & vbCrLf &
                   " " & vbCrLf

        Return sTxtSql
    End Function

    Public Shared Function InsertMovimentacaoLoteProduto() As Object
        Dim sTxtSql

        sTxtSql = ""

        ' The insert branch needs the lot to be absent and @flgoperacao to differ from 'S'. Every
        ' other case falls to ELSE, including an 'S' operation on a lot that does not exist. In
        ' that case the SELECT TOP 1 assigns nothing, @lote_nro_movimentacao and
        ' @lote_dta_movimentacao keep the values the caller bound, and the UPDATE touches only
        ' rows that match those values. Both variables are undeclared in the text, so they must be
        ' bound as parameters. When several rows share the lot key, ORDER BY STATUS_LOTE picks the
        ' lowest status value, and the UPDATE then changes only the row of that movement.
        sTxtSql &= " IF NOT EXISTS(SELECT TOP 1 NRO_LOTE FROM TB_LOTE " & vbCrLf &
                   "    WHERE " & vbCrLf &
                   "       COD_LOJA = @codloja AND " & vbCrLf &
                   "       COD_PRODUTO = @codproduto AND " & vbCrLf &
                   "       NRO_LOTE = @nrolote AND " & vbCrLf &
                   "       DTA_FABRICACAO = @lotedtfab AND " & vbCrLf &
                   "       DTA_VENCIMENTO = @lotedtvenc) AND @flgoperacao <> 'S' " & vbCrLf &
                   " BEGIN" & vbCrLf &
                   "    INSERT INTO TB_LOTE " & vbCrLf &
                   "       ( " & vbCrLf &
                   "          NRO_LOTE, " & vbCrLf &
                   "          COD_PRODUTO, " & vbCrLf &
                   "          COD_LOJA, " & vbCrLf &
                   "          NRO_MOVIMENTACAO, " & vbCrLf &
                   "          DTA_MOVIMENTACAO, " & vbCrLf &
                   "          STATUS_LOTE, " & vbCrLf &
                   "          QTA_LOTE, " & vbCrLf &
                   "          DTA_VENCIMENTO, " & vbCrLf &
                   "          DTA_FABRICACAO, " & vbCrLf &
                   "          QTA_ENTRADA, " & vbCrLf &
                   "          DTA_ULT_ALTERACAO " & vbCrLf &
                   "       ) " & vbCrLf &
                   "       VALUES " & vbCrLf &
                   "       ( " & vbCrLf &
                   "          @nrolote, " & vbCrLf &
                   "          @codproduto, " & vbCrLf &
                   "          @codloja, " & vbCrLf &
                   "          @nromov, " & vbCrLf &
                   "          @dtmov, " & vbCrLf &
                   "          @statuslotefinalidade_i, " & vbCrLf &
                   "          @qtdpedido, " & vbCrLf &
                   "          @lotedtvenc, " & vbCrLf &
                   "          @lotedtfab, " & vbCrLf &
                   "          @qtdpedido, " & vbCrLf &
                   "          getdate() " & vbCrLf &
                   "       ) " & vbCrLf &
                   " END " & vbCrLf &
                   " ELSE " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "    SELECT TOP 1 " & vbCrLf &
                   "         @lote_nro_movimentacao = NRO_MOVIMENTACAO, " & vbCrLf &
                   "         @lote_dta_movimentacao = DTA_MOVIMENTACAO " & vbCrLf &
                   "      FROM " & vbCrLf &
                   "         TB_LOTE " & vbCrLf &
                   "      WHERE " & vbCrLf &
                   "         COD_LOJA = @codloja AND " & vbCrLf &
                   "         COD_PRODUTO = @codproduto AND " & vbCrLf &
                   "         NRO_LOTE = @nrolote AND " & vbCrLf &
                   "         DTA_FABRICACAO = @lotedtfab AND " & vbCrLf &
                   "         DTA_VENCIMENTO = @lotedtvenc " & vbCrLf &
                   "      ORDER BY " & vbCrLf &
                   "         STATUS_LOTE " & vbCrLf &
                   " " & vbCrLf &
                   "    UPDATE TB_LOTE SET " & vbCrLf &
                   "          QTA_LOTE = @qtaestoquefinalidade, " & vbCrLf &
                   "          STATUS_LOTE = @statuslotefinalidade_u, " & vbCrLf &
                   "          DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                   "       WHERE " & vbCrLf &
                   "          COD_PRODUTO = @codproduto AND " & vbCrLf &
                   "          COD_LOJA = @codloja AND " & vbCrLf &
                   "          NRO_LOTE = @nrolote AND " & vbCrLf &
                   "          DTA_FABRICACAO = @lotedtfab AND " & vbCrLf &
                   "          DTA_VENCIMENTO = @lotedtvenc AND " & vbCrLf &
                   "          NRO_MOVIMENTACAO = @lote_nro_movimentacao AND " & vbCrLf &
                   "          DTA_MOVIMENTACAO = @lote_dta_movimentacao " & vbCrLf &
                   " End " & vbCrLf &
                   " " & vbCrLf

        Return sTxtSql
    End Function

    Public Shared Function InsertNfe(sNfe As String) As String
        Dim sTxtSql As String

        Try
            sTxtSql = " 		INSERT INTO TB_NFE( " & vbCrLf &
                      " 							NRO_NFE, " & vbCrLf &
                      " 							COD_LOJA, " & vbCrLf &
                      " 							NRO_SERIE, " & vbCrLf &
                      " 							NRO_MODELO, " & vbCrLf &
                      " 							STS_NFE, " & vbCrLf &
                      " 							COD_USUARIO_SISTEMA, " & vbCrLf &
                      " 							DTA_ULT_ALTERACAO) " & vbCrLf &
                      " 							VALUES( " & vbCrLf &
                      " 							'" & SqlTexto(sNfe) & "', " & vbCrLf &
                      " 							@CODLOJA, " & vbCrLf &
                      " 							@NROSERIE, " & vbCrLf &
                      " 							@NROMODELO, " & vbCrLf &
                      " 							@STSNFE, " & vbCrLf &
                      " 							@CODUSUARIOSISTEMA, " & vbCrLf &
                      " 							GETDATE()) " & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function InsertNfe() As String
        Dim sTxtSql As String = ""

        Try
            ' Opening the transaction in the text keeps the UPDLOCK/SERIALIZABLE locks taken by
            ' the update until COMMIT. Another session therefore cannot insert the same key
            ' between this update and the insert.
            sTxtSql &= " begin transaction " & vbCrLf

            sTxtSql &= " update tb_nfe with (updlock,serializable) set " & vbCrLf &
                       "       sts_nfe = @stsnfe, " & vbCrLf &
                       "       cod_usuario_sistema = @codusuariosistema, " & vbCrLf &
                       "       dta_ult_alteracao = getdate() " & vbCrLf &
                       "    where " & vbCrLf &
                       "       cod_loja = @codloja and " & vbCrLf &
                       "       nro_nfe = @nronfe and " & vbCrLf &
                       "       nro_serie = @nroserie and " & vbCrLf &
                       "       nro_modelo = @nromodelo " & vbCrLf &
                       " " & vbCrLf

            ' As in AtualizaDadosNFe, this check must immediately follow the update so that
            ' @@ROWCOUNT still describes it.
            sTxtSql &= " if @@rowcount = 0 " & " begin " & vbCrLf

            sTxtSql &= "    insert into tb_nfe ( " & vbCrLf &
                       "       nro_nfe, " & vbCrLf &
                       "       cod_loja, " & vbCrLf &
                       "       nro_serie, " & vbCrLf &
                       "       nro_modelo, " & vbCrLf &
                       "       sts_nfe, " & vbCrLf &
                       "       cod_usuario_sistema, " & vbCrLf &
                       "       dta_ult_alteracao) " & vbCrLf &
                       "    values( " & vbCrLf &
                       "       @nronfe, " & vbCrLf &
                       "       @codloja, " & vbCrLf &
                       "       @nroserie, " & vbCrLf &
                       "       @nromodelo, " & vbCrLf &
                       "       @stsnfe, " & vbCrLf &
                       "       @codusuariosistema, " & vbCrLf &
                       "       getdate()) " & vbCrLf &
                       " " & vbCrLf

            sTxtSql &= " end " & vbCrLf

            sTxtSql &= " commit transaction " & vbCrLf &
                       " " & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function InserirNota() As String
        Dim sTxtSql As String = ""

        Try
            ' The columns and VALUES are matched by position, not by name. A column added to one
            ' list must be added to the other at the same position, or every later value lands in
            ' the wrong column.
            sTxtSql = " INSERT INTO TB_NOTA (" & vbCrLf &
                   " COD_LOJA, " & vbCrLf &
                   " COD_RELACIONA, " & vbCrLf &
                   " COD_FRETE, " & vbCrLf &
                   " COD_MAQ, " & vbCrLf &
                   " DSC_ADICIONAL, " & vbCrLf &
                   " DSC_BAIRRO, " & vbCrLf &
                   " DSC_COMPLEMENTO_TRANS, " & vbCrLf &
                   " DSC_ENDERECO_TRANS, " & vbCrLf &
                   " DSC_FANTASIA_TRANS, " & vbCrLf &
                   " DSC_INSCRICAO_TRANS, " & vbCrLf &
                   " DSC_MARCA_TRANS, " & vbCrLf &
                   " DSC_MUNICIPIO_TRANS, " & vbCrLf &
                   " DTA_EMISSAO, " & vbCrLf &
                   " DTA_HRA_NOTA, " & vbCrLf &
                   " DTA_VENCIMENTO, " & vbCrLf &
                   " FLAG_SITUACAO, " & vbCrLf &
                   " FLAG_OPERACAO, " & vbCrLf &
                   " IDE_PEDIDO, " & vbCrLf &
                   " KEY_ELETRONICA, " & vbCrLf &
                   " KEY_VALIDACAO, " & vbCrLf &
                   " NRO_CEP, " & vbCrLf &
                   " NRO_CFOP, " & vbCrLf &
                   " NRO_CNPJ, " & vbCrLf &
                   " NRO_CNPJ_TRANS, " & vbCrLf &
                   " NRO_FONE_TRANS, " & vbCrLf &
                   " NRO_MODELO, " & vbCrLf &
                   " NRO_NOTA, " & vbCrLf &
                   " NRO_PERIODO, " & vbCrLf &
                   " NRO_SERIE, " & vbCrLf &
                   " NRO_SSERIE, " & vbCrLf &
                   " NRO_TRANS, " & vbCrLf &
                   " PLC_VEICULO, " & vbCrLf &
                   " QTA_PRODUTO, " & vbCrLf &
                   " QTA_ITENS, " & vbCrLf &
                   " QTA_PARCELA, " & vbCrLf &
                   " QTA_TRANS, " & vbCrLf &
                   " QTA_PESO_LIQUIDO, " & vbCrLf &
                   " QTA_PESO_BRUTO, " & vbCrLf &
                   " UF_NOTA, " & vbCrLf &
                   " UF_TRANS, " & vbCrLf &
                   " UF_ENDERECO, " & vbCrLf &
                   " VLR_BASE, " & vbCrLf &
                   " VLR_BASE_RETIDA, " & vbCrLf &
                   " VLR_BRUTO, " & vbCrLf &
                   " VLR_DESCONTO, " & vbCrLf &
                   " VLR_DESPESAS, " & vbCrLf &
                   " VLR_FRETE, " & vbCrLf &
                   " VLR_FRETE_TRANS, " & vbCrLf &
                   " VLR_LIQUIDO, " & vbCrLf &
                   " VLR_ICMS, " & vbCrLf &
                   " VLR_ISENTO, " & vbCrLf &
                   " VLR_NOTA, " & vbCrLf &
                   " VLR_OUTROS, " & vbCrLf &
                   " VLR_PARCELA, " & vbCrLf &
                   " VLR_REPASSE, " & vbCrLf &
                   " VLR_SUBSTITUICAO, " & vbCrLf &
                   " VLR_SUBSTITUIDO, " & vbCrLf &
                   " FLAG_RELACIONA, " & vbCrLf &
                   " VLR_SEGU, " & vbCrLf &
                   " COD_USUARIO_SISTEMA, " & vbCrLf &
                   " VLR_FCP, " & vbCrLf &
                   " NRO_PROTOCOLO, " & vbCrLf &
                   " DTA_ULT_ALTERACAO) " & vbCrLf &
                   " Values ( " & vbCrLf &
                   " @CODLOJA, " & vbCrLf &
                   " @CODRELACIONA, " & vbCrLf &
                   " @CODFRETE, " & vbCrLf &
                   " @CODMAQ, " & vbCrLf &
                   " @DSCADICIONAL, " & vbCrLf &
                   " @DSCBAIRRO, " & vbCrLf &
                   " @DSCCOMPLEMENTOTRANS, " & vbCrLf &
                   " @DSCENDERECOTRANS, " & vbCrLf &
                   " @DSCFANTASIATRANS, " & vbCrLf &
                   " @DSCINSCRICAOTRANS, " & vbCrLf &
                   " @DSCMARCATRANS, " & vbCrLf &
                   " @DSCMUNICIPIOTRANS, " & vbCrLf &
                   " @DTAEMISSAO, " & vbCrLf &
                   " @DTAHRANOTA, " & vbCrLf &
                   " @DTAVENCIMENTO, " & vbCrLf &
                   " @FLAGSITUACAO, " & vbCrLf &
                   " @FLAGOPERACAO, " & vbCrLf &
                   " @IDEPEDIDO, " & vbCrLf &
                   " @KEYELETRONICA, " & vbCrLf &
                   " @KEYVALIDACAO, " & vbCrLf &
                   " @NROCEP, " & vbCrLf &
                   " @NROCFOP, " & vbCrLf &
                   " @NROCNPJ, " & vbCrLf &
                   " @NROCNPJTRANS, " & vbCrLf &
                   " @NROFONETRANS, " & vbCrLf &
                   " @NROMODELO, " & vbCrLf &
                   " @NRONOTA, " & vbCrLf &
                   " @NROPERIODO, " & vbCrLf &
                   " @NROSERIE, " & vbCrLf &
                   " @NROSSERIE, " & vbCrLf &
                   " @NROTRANS, " & vbCrLf &
                   " @PLCVEICULO, " & vbCrLf &
                   " @QTAPRODUTO, " & vbCrLf &
                   " @QTAITENS, " & vbCrLf &
                   " @QTAPARCELA, " & vbCrLf &
                   " @QTATRANS, " & vbCrLf &
                   " @QTAPESOLIQUIDO, " & vbCrLf &
                   " @QTAPESOBRUTO, " & vbCrLf &
                   " @UFNOTA, " & vbCrLf &
                   " @UFTRANS, " & vbCrLf &
                   " @UFENDERECO, " & vbCrLf &
                   " @VLRBASE, " & vbCrLf &
                   " @VLRBASERETIDA, " & vbCrLf &
                   " @VLRBRUTO, " & vbCrLf &
                   " @VLRDESCONTO, " & vbCrLf &
                   " @VLRDESPESAS, " & vbCrLf &
                   " @VLRFRETE, " & vbCrLf &
                   " @VLRFRETETRANS, " & vbCrLf &
                   " @VLRLIQUIDO, " & vbCrLf &
                   " @VLRICMS, " & vbCrLf &
                   " @VLRISENTO, " & vbCrLf &
                   " @VLRNOTA, " & vbCrLf &
                   " @VLROUTROS, " & vbCrLf &
                   " @VLRPARCELA, " & vbCrLf &
                   " @VLRREPASSE, " & vbCrLf &
                   " @VLRSUBSTITUICAO, " & vbCrLf &
                   " @VLRSUBSTITUIDO, " & vbCrLf &
                   " @FLAGRELACIONA, " & vbCrLf &
                   " @VLRSEGU, " & vbCrLf &
                   " @CODUSUARIOSISTEMA, " & vbCrLf &
                   " @VLRFCP, " & vbCrLf &
                   " @NROPROTOCOLO, " & vbCrLf &
                   " GETDATE()) " & vbCrLf &
                   " " & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function InterEstadual() As String
        Dim sTxtSql As String

        Try
            ' PER_INTER is a scalar subquery over TB_INTER_ESTADUAL that falls back to 0 when
            ' nothing matches. A scalar subquery that finds more than one row raises an error
            ' instead. Once GETDATE() reaches the literal cutoff in the CASE, PER_IDESTINO is
            ' fixed at 100 and PER_IORIGEM at 0. Before that cutoff, both come from the TB_ICMS
            ' row of the current year. Style 112 formats the date as yyyymmdd, so SUBSTRING 1 to 4
            ' is the four-digit year compared with NRO_ANO.
            sTxtSql = "SELECT " & vbCrLf &
                      "  ISNULL((SELECT TB_INTER_ESTADUAL.PER_ALIQUOTA " & vbCrLf &
                      "           FROM TB_INTER_ESTADUAL" & vbCrLf &
                      "           WHERE" & vbCrLf &
                      "           TB_INTER_ESTADUAL.FLAG_INTER_ESTADUAL = @FLGOPERACAO AND " & vbCrLf &
                      "           TB_INTER_ESTADUAL.COD_INTER_ESTADUAL = @UF AND " & vbCrLf &
                      "           TB_INTER_ESTADUAL.COD_LOJA = @CODLOJA ),0) AS PER_INTER ," & vbCrLf &
                      "  ISNULL(TB_ICMS_RELACIONADO.PER_ORIGEM,0) AS PER_ORIGEM, " & vbCrLf &
                      "  ISNULL(TB_ICMS_RELACIONADO.PER_DESTINO,0) AS PER_DESTINO, " & vbCrLf &
                      "  CASE WHEN GETDATE() >= '20200101' THEN 100 ELSE  " & vbCrLf &
                      "  ISNULL((SELECT PER_DESTINO FROM TB_ICMS " & vbCrLf &
                      "           WHERE" & vbCrLf &
                      "           NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IDESTINO,  " & vbCrLf &
                      "  CASE WHEN GETDATE() >= '20200101' THEN 0 ELSE " & vbCrLf &
                      "  ISNULL((SELECT PER_ORIGEM FROM TB_ICMS " & vbCrLf &
                      "           WHERE" & vbCrLf &
                      "           NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IORIGEM " & vbCrLf &
                      "  FROM TB_ICMS_RELACIONADO " & vbCrLf &
                      "  WHERE" & vbCrLf &
                      "  TB_ICMS_RELACIONADO.COD_LOJA = @CODLOJA AND " & vbCrLf &
                      "  TB_ICMS_RELACIONADO.UF = @UF AND" & vbCrLf &
                      "  TB_ICMS_RELACIONADO.PER_ORIGEM=@PERORIGEM" & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function NotaMov() As String
        Dim sTxtSql As String

        Try
            ' DSC_FANTASIA depends on FLAG_RELACIONA, with NULL read as 'F'. 'L' takes the store
            ' name, 'C' takes the client's trade name, and anything else takes the manufacturer's.
            ' All three tables are joined on the same COD_RELACIONA. Items are linked by
            ' NRO_MOVIMENTACAO = NRO_NOTA and an equal date. The subquery's TOP 1 has no ORDER BY,
            ' so one unspecified item row is compared. A note without items yields NULL, which is
            ' never equal, and the note is dropped.
            sTxtSql = " SELECT " & vbCrLf &
                      " TB_NOTA.COD_LOJA, " & vbCrLf &
                      " TB_NOTA.COD_RELACIONA, " & vbCrLf &
                      " TB_NOTA.DTA_HRA_NOTA, " & vbCrLf &
                      " TB_NOTA.DTA_VENCIMENTO, " & vbCrLf &
                      " TB_NOTA.IDE_PEDIDO, " & vbCrLf &
                      " TB_NOTA.IDE_NOTA, " & vbCrLf &
                      " TB_NOTA.NRO_MODELO, " & vbCrLf &
                      " TB_NOTA.NRO_NOTA, " & vbCrLf &
                      " TB_NOTA.NRO_SERIE, " & vbCrLf &
                      " TB_NOTA.NRO_SSERIE, " & vbCrLf &
                      " TB_NOTA.VLR_BRUTO, " & vbCrLf &
                      " TB_NOTA.VLR_LIQUIDO, " & vbCrLf &
                      " TB_NOTA.VLR_NOTA, " & vbCrLf &
                      " TB_NOTA.NRO_CNPJ, " & vbCrLf &
                      " (CASE WHEN ISNULL(TB_NOTA.FLAG_RELACIONA,'F') = 'L' THEN TB_EMPRESAS.DSC_LOJA " &
                      " WHEN ISNULL(TB_NOTA.FLAG_RELACIONA,'F') = 'C' THEN TB_CLIENTE.NOME_FANTASIA " &
                      " ELSE  TB_FABRICANTE.DSC_FANTASIA END) AS DSC_FANTASIA, " & vbCrLf &
                      " 'S' AS TIPO " & vbCrLf &
                      " FROM TB_NOTA " & vbCrLf &
                      " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
                      " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf &
                      " TB_EMPRESAS.COD_LOJA = TB_NOTA.COD_RELACIONA " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf &
                      " TB_CLIENTE.COD_CLIENTE = TB_NOTA.COD_RELACIONA " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " TB_NOTA.COD_LOJA = @CODLOJA AND " & vbCrLf &
                      " TB_NOTA.NRO_NOTA = @NRONOTA AND " & vbCrLf &
                      " TB_NOTA.FLAG_SITUACAO <> @FLAGSITUACAO AND " & vbCrLf &
                      " (SELECT TOP 1 FLG_MOVIMENTACAO " & vbCrLf &
                      "			  FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                      "			  WHERE " & vbCrLf &
                      "			  COD_LOJA = TB_NOTA.COD_LOJA AND " & vbCrLf &
                      "			  NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND " & vbCrLf &
                      "			  DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA) = @FLGMOVIMENTACAO " & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Lists the item movements behind a note identified by number, store and date, all embedded as
    ''' quoted literals. The path runs from note to TB_VENDAS by IDE_NOTA, then to items by sale
    ''' number, sale date and store, then to the product's stock row.
    ''' </summary>
    Public Shared Function NotaProdMov(sCodLoja As String, sNroNota As String, sFlgMov As String, sDtNota As String) As String
        Dim sTxtSql As String

        Try
            ' Every join is LEFT, so a note with no sale or no items still returns one row whose
            ' item columns are NULL. The ISNULLs turn those into 0, with QTD_EMBALAGEM 1 and the
            ' flags 'N'. VLR_PMU is a per-unit cost: VALOR_PMU 12.00 with QTA_EMBALAGEM 6 gives
            ' 2.00, and a missing stock row gives 0 / 1 = 0. Only a NULL package size falls back
            ' to 1.
            sTxtSql = " SELECT " & vbCrLf &
                      " I.NRO_MOVIMENTACAO, " & vbCrLf &
                      " I.NRO_CFOP, " & vbCrLf &
                      " I.COD_PRODUTO, " & vbCrLf &
                      " I.FLG_OPERACAO, " & vbCrLf &
                      " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf &
                      " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf &
                      " ISNULL(I.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbCrLf &
                      " ISNULL(I.VLR_BASE,0) AS VLR_BASE, " & vbCrLf &
                      " ISNULL(I.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf &
                      " ISNULL(I.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
                      " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf &
                      " ISNULL(I.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, " & vbCrLf &
                      " ISNULL(I.VLR_COMPRA,0) AS VLR_COMPRA, " & vbCrLf &
                      " I.DSC_PRODUTO, " & vbCrLf &
                      " I.COD_UNIDADE, " & vbCrLf &
                      " I.COD_SITUACAO, " & vbCrLf &
                      " ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf &
                      " ISNULL(I.VLR_ICMS,0) AS VLR_ICMS, " & vbCrLf &
                      " ISNULL(I.VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbCrLf &
                      " I.COD_LOJA, " & vbCrLf &
                      " I.COD_TRIBUTACAO, " & vbCrLf &
                      " I.DTA_MOVIMENTACAO, " & vbCrLf &
                      " ISNULL(I.FLG_CONTROLE,'N') AS FLG_CONTROLE, " & vbCrLf &
                      " ISNULL(I.FLG_KIT,'N') AS FLG_KIT, " & vbCrLf &
                      " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
                      " (ISNULL(PE.VALOR_PMU,0) / ISNULL(PE.QTA_EMBALAGEM,1) ) AS VLR_PMU," & vbCrLf &
                      " I.NRO_LOTE " & vbCrLf &
                      " FROM TB_NOTA N " & vbCrLf &
                      " LEFT OUTER JOIN TB_VENDAS V ON" & vbCrLf &
                      " V.IDE_NOTA = N.IDE_NOTA" & vbCrLf &
                      " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON" & vbCrLf &
                      " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND" & vbCrLf &
                      " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND" & vbCrLf &
                      " I.COD_LOJA = V.COD_LOJA" & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON" & vbCrLf &
                      " PE.COD_LOJA = I.COD_LOJA AND" & vbCrLf &
                      " PE.COD_PRODUTO = I.COD_PRODUTO" & vbCrLf &
                      " WHERE " & vbCrLf &
                      " N.NRO_NOTA = '" & SqlTexto(sNroNota) & "' AND" & vbCrLf &
                      " N.COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf &
                      " N.DTA_HRA_NOTA = '" & SqlTexto(sDtNota) & "'" & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Lists the items of a movement whose number equals sNroNota and attaches the fiscal operation
    ''' for each product's classification. The operation is chosen by state flag, CNPJ/CPF flag,
    ''' operation flag, operation type and CFOP id. CFOP code, IPI, tax percent, tax code and origin
    ''' come from that fiscal row; the other values come from the item itself.
    ''' </summary>
    Public Shared Function NotaProdMov(sCodloja As String, sNroNota As String, sFlgMov As String, sFlgEstado As String, sFlgCgcPf As String, sFlgOper As String, sFlgTipoOper As String, iCfop As Integer) As String
        Dim sTxtSql As String

        Try
            ' The WHERE tests columns of TB_OPERACAO_FISCAL, so items without a matching fiscal
            ' row are filtered out and that LEFT JOIN behaves as an inner join. iCfop is an
            ' Integer, so its text holds only digits and the server converts the quoted literal
            ' for the IDE_CFOP comparison. COD_ORIGEM falls back to '0'.
            sTxtSql = " SELECT " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf &
                      " TB_CFOP.COD_CFOP, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.VLR_BASE, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.VLR_IPI, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.PER_TRIBUTACAO, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.COD_UNIDADE, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.COD_SITUACAO, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.VLR_ICMS, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf &
                      " TB_NOTA.COD_RELACIONA, " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                      " ISNULL(TB_OPERACAO_FISCAL.COD_ORIGEM,'0') AS COD_ORIGEM " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_NOTA ON " & vbCrLf &
                      " TB_NOTA.NRO_NOTA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
                      " TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                      " TB_NOTA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf &
                      " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & SqlTexto(sCodloja) & "' AND " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '" & SqlTexto(sNroNota) & "' AND " & vbCrLf &
                      " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO= '" & SqlTexto(sFlgMov) & "' AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & SqlTexto(sFlgEstado) & "' AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & SqlTexto(sFlgCgcPf) & "' AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_OPERACAO = '" & SqlTexto(sFlgOper) & "' AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.IDE_CFOP = '" & iCfop & "' AND " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = '" & SqlTexto(sFlgTipoOper) & "' " & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function PegaNroNfe() As String
        Dim sTxtSql As String

        Try
            ' Numeric series and model parameters are converted to INT and assigned back to the
            ' parameter, so with a text parameter '001' becomes '1' and matches the stored form.
            ' UPDLOCK with HOLDLOCK keeps the scanned key range locked until COMMIT, so two
            ' concurrent calls cannot both take the same next number. Comparing @NROAUX with 0
            ' converts the text to a number, so '0' counts as no free number. Any error inside
            ' TRY, including a NRO_NFE value that is not numeric in the INT casts, rolls back the
            ' open transaction and is rethrown by THROW.
            sTxtSql = " DECLARE @NRONFE VARCHAR(10), @NROAUX VARCHAR(10) " & vbCrLf &
                     "  " & vbCrLf &
                     " IF ISNUMERIC(@NROSERIE) = 1  " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " 	SELECT @NROSERIE = CONVERT(INT,@NROSERIE) " & vbCrLf &
                     " END " & vbCrLf &
                     " IF ISNUMERIC(@NROMODELO) = 1  " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " 	SELECT @NROMODELO = CONVERT(INT,@NROMODELO) " & vbCrLf &
                     " END " & vbCrLf &
                     " " & vbCrLf &
                     " BEGIN TRY " & vbCrLf &
                     " BEGIN TRANSACTION " & vbCrLf &
                     " SELECT @NROAUX = CONVERT(VARCHAR,(ISNULL((SELECT MIN(CAST(NRO_NFE AS INT)) FROM TB_NFE WITH (UPDLOCK, HOLDLOCK) WHERE COD_LOJA = @CODLOJA AND NRO_SERIE = CAST(@NROSERIE AS INT) AND NRO_MODELO = @NROMODELO AND (STS_NFE = '' OR STS_NFE IS NULL)),0)))" & vbCrLf &
                     " SELECT @NRONFE = CONVERT(VARCHAR,(ISNULL((SELECT MAX(CAST(NRO_NFE AS INT)) FROM TB_NFE WITH (UPDLOCK, HOLDLOCK) WHERE COD_LOJA = @CODLOJA AND NRO_SERIE = CAST(@NROSERIE AS INT) AND NRO_MODELO = @NROMODELO) ,0) + 1)) " & vbCrLf &
                     "  " & vbCrLf &
                     " IF @NROAUX = '' OR @NROAUX = 0 " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " 		INSERT INTO TB_NFE( " & vbCrLf &
                     " 							NRO_NFE, " & vbCrLf &
                     " 							COD_LOJA, " & vbCrLf &
                     " 							NRO_SERIE, " & vbCrLf &
                     " 							NRO_MODELO, " & vbCrLf &
                     " 							STS_NFE, " & vbCrLf &
                     " 							COD_USUARIO_SISTEMA, " & vbCrLf &
                     " 							DTA_ULT_ALTERACAO) " & vbCrLf &
                     " 							VALUES( " & vbCrLf &
                     " 							@NRONFE, " & vbCrLf &
                     " 							@CODLOJA, " & vbCrLf &
                     " 							@NROSERIE, " & vbCrLf &
                     " 							@NROMODELO, " & vbCrLf &
                     " 							@STSNFE, " & vbCrLf &
                     " 							@CODUSUARIOSISTEMA, " & vbCrLf &
                     " 							GETDATE()) " & vbCrLf &
                     " END " & vbCrLf &
                     " ELSE " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " 		UPDATE TB_NFE SET  " & vbCrLf &
                     " 		STS_NFE = @STSNFE , " & vbCrLf &
                     " 		COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA," & vbCrLf &
                     "     DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                     " 		WHERE  " & vbCrLf &
                     " 		COD_LOJA = @CODLOJA AND  " & vbCrLf &
                     " 		NRO_SERIE = @NROSERIE AND  " & vbCrLf &
                     " 		NRO_MODELO = @NROMODELO AND  " & vbCrLf &
                     " 		NRO_NFE = @NROAUX " & vbCrLf &
                     "  " & vbCrLf &
                     " 		SELECT @NRONFE = @NROAUX " & vbCrLf &
                     " END " & vbCrLf &
                     "  " & vbCrLf &
                     " COMMIT TRANSACTION " & vbCrLf &
                     " END TRY " & vbCrLf &
                     " BEGIN CATCH " & vbCrLf &
                     " 		IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION; " & vbCrLf &
                     " 		THROW; " & vbCrLf &
                     " END CATCH " & vbCrLf &
                     " SELECT @NRONFE AS NRO_NFE " & vbCrLf

        Catch ex As Exception
            ' Only a failure while building the string lands here; errors raised by the T-SQL
            ' reach the caller through THROW when the command runs.
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    Public Shared Function SelecionaUF() As String
        Dim sTxtSQl As String

        Try
            sTxtSQl = " SELECT  COD_UF" & vbCrLf &
                      " FROM TB_UF " &
                      " WHERE  " &
                      " UF = @UF "

        Catch ex As Exception
            sTxtSQl = String.Empty
        End Try

        Return sTxtSQl
    End Function

    ''' <summary>
    ''' Lists every row of TB_UF with abbreviation, name and COD_UF. There is no filter and no ORDER
    ''' BY, so row order is up to the server.
    ''' </summary>
    Public Shared Function SelecionaUFComIBGE() As String
        Dim sTxtSql As String

        Try
            sTxtSql = " SELECT " & vbCrLf &
                      "       UF, " & vbCrLf &
                      "       DSC_UF, " & vbCrLf &
                      "       COD_UF " & vbCrLf &
                      "    FROM " & vbCrLf &
                      "       TB_UF " & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Returns every client with its first contact and descriptive lookups. The text ends after the
    ''' last join, so any filter a caller appends must begin with WHERE.
    ''' </summary>
    Public Shared Function SelectCliente() As String
        Dim sTxtSql As String

        ' The contact join is limited to the NS_CONTATO chosen by an unordered TOP 1 per client. A
        ' client normally yields one row, and a client without contacts still appears with NULL
        ' contact columns. TB_CEP supplies COD_MUNICIPIO through the client's postal code.
        sTxtSql = " SELECT  " & vbCrLf &
                  "       TB_CLIENTE.*, " & vbCrLf &
                  "       TB_CONTATO.NOME_CONTATO,  " & vbCrLf &
                  "       TB_CONTATO.DSC_CONTATO, " & vbCrLf &
                  "       TB_CONTATO.NS_CONTATO, " & vbCrLf &
                  "       TB_CONTATO.COD_TIPO_CONTATO, " & vbCrLf &
                  "       TB_TIPO_CONTATO.DSC_TIPO_CONTATO, " & vbCrLf &
                  "       TB_PROMOCAO.DSC_PROMOCAO, " & vbCrLf &
                  "       TB_TIPO_DESCONTO.DSC_TIPO_DESCONTO, " & vbCrLf &
                  "       TB_TIPO_DESCONTO.COD_TIPO_DESCONTO, " & vbCrLf &
                  "       TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbCrLf &
                  "       TB_UF.DSC_UF, " & vbCrLf &
                  "       TB_GRUPO.DSC_GRUPO, " & vbCrLf &
                  "       TB_SETOR.DSC_SETOR, " & vbCrLf &
                  "       TB_TIPO_DOCUMENTO.DSC_TIPO_DOCUMENTO, " & vbCrLf &
                  "       TB_CEP.COD_MUNICIPIO " & vbCrLf &
                  "    FROM " & vbCrLf &
                  "       TB_CLIENTE " & vbCrLf &
                  "    LEFT OUTER JOIN TB_CONTATO ON " & vbCrLf &
                  "       TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE AND " & vbCrLf &
                  "       TB_CONTATO.NS_CONTATO = " & vbCrLf &
                  "          (SELECT TOP 1 NS_CONTATO FROM TB_CONTATO WHERE COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) " & vbCrLf &
                  "    LEFT OUTER JOIN TB_TIPO_CONTATO ON " & vbCrLf &
                  "       TB_CONTATO.COD_TIPO_CONTATO = TB_TIPO_CONTATO.COD_TIPO_CONTATO " & vbCrLf &
                  "    LEFT OUTER JOIN TB_PROMOCAO ON " & vbCrLf &
                  "       TB_CLIENTE.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf &
                  "    LEFT OUTER JOIN TB_TIPO_DESCONTO ON " & vbCrLf &
                  "       TB_CLIENTE.COD_TIPO_DESCONTO = TB_TIPO_DESCONTO.COD_TIPO_DESCONTO " & vbCrLf &
                  "    LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbCrLf &
                  "       TB_CLIENTE.COD_TIPO_CLIENTE=TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbCrLf &
                  "    LEFT OUTER JOIN TB_UF ON " & vbCrLf &
                  "       TB_CLIENTE.UF=TB_UF.UF " & vbCrLf &
                  "    LEFT OUTER JOIN TB_GRUPO ON " & vbCrLf &
                  "       TB_CLIENTE.COD_GRUPO=TB_GRUPO.COD_GRUPO " & vbCrLf &
                  "    LEFT OUTER JOIN TB_SETOR ON " & vbCrLf &
                  "       TB_CLIENTE.COD_SETOR=TB_SETOR.COD_SETOR " & vbCrLf &
                  "    LEFT OUTER JOIN TB_TIPO_DOCUMENTO ON " & vbCrLf &
                  "       TB_CLIENTE.COD_TIPO_DOCUMENTO=TB_TIPO_DOCUMENTO.COD_TIPO_DOCUMENTO " & vbCrLf &
                  "    LEFT OUTER JOIN TB_CEP ON " & vbCrLf &
                  "       TB_CLIENTE.NRO_CEP = TB_CEP.NRO_CEP " & vbCrLf

        Return sTxtSql
    End Function

    Public Shared Function SelectDestinatario() As String
        Dim sTxtSql As String

        ' Each branch takes TOP 1 on its own, and UNION removes duplicate rows. A NULL code makes
        ' the concatenation NULL, which ISNULL turns into ''. NOLOCK reads without waiting on
        ' writers, so uncommitted rows can be seen.
        sTxtSql = " select " & vbCrLf &
                  "    top 1 " & vbCrLf &
                  "       isnull('CC@' + cli.cod_cliente, '') as codigo " & vbCrLf &
                  "    from " & vbCrLf &
                  "       tb_cliente cli with(nolock) " & vbCrLf &
                  "    where " & vbCrLf &
                  "       cli.cnpj_cpf = @cnpjcpf " & vbCrLf &
                  " union " & vbCrLf &
                  " select " & vbCrLf &
                  "    top 1 " & vbCrLf &
                  "       isnull('FF@' + fab.cod_fabricante, '') as codigo " & vbCrLf &
                  "    from " & vbCrLf &
                  "       tb_fabricante fab with(nolock) " & vbCrLf &
                  "    where " & vbCrLf &
                  "       fab.cnpjcpf = @cnpjcpf " & vbCrLf &
                  " " & vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Returns all manufacturers with type description, state name and municipality code. It has no
    ''' WHERE, so a caller's filter must start with WHERE. COD_SUFRAMA is a constant single space,
    ''' not read from any table.
    ''' </summary>
    Public Shared Function SelectFabricante() As String
        Dim sTxtSql As String

        sTxtSql = " Select " & vbCrLf &
                  "       TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf &
                  "       TB_FABRICANTE.COD_INTERNO, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_BAIRRO, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_ESPECIALISTA, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_ENDERECO, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_MUNICIPIO, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_RAZAO, " & vbCrLf &
                  "       TB_FABRICANTE.COD_ORGAO, " & vbCrLf &
                  "       TB_FABRICANTE.COD_ORGAOUF, " & vbCrLf &
                  "       TB_FABRICANTE.NRO_CEP, " & vbCrLf &
                  "       TB_FABRICANTE.CNPJCPF, " & vbCrLf &
                  "       TB_FABRICANTE.INSCRICAO_ESTADUAL, " & vbCrLf &
                  "       TB_FABRICANTE.DTA_VALIDADE, " & vbCrLf &
                  "       TB_FABRICANTE.DDD_FAX, " & vbCrLf &
                  "       TB_FABRICANTE.NRO_FAX, " & vbCrLf &
                  "       TB_FABRICANTE.DDD_TELEFONE, " & vbCrLf &
                  "       TB_FABRICANTE.NRO_TELEFONE, " & vbCrLf &
                  "       TB_FABRICANTE.STATUS_FABRICANTE, " & vbCrLf &
                  "       TB_FABRICANTE.COD_TIPO_FABRICANTE, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_PRECO, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_CADASTRO, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_PEDIDO, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_NOTA, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_SISTEMA_PRECO, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_SISTEMA_PEDIDO, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_SISTEMA_NOTA, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_PRECO, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_PRECO, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_NOTA, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & vbCrLf &
                  "       TB_FABRICANTE.DDD_CELULAR, " & vbCrLf &
                  "       TB_FABRICANTE.NRO_CELULAR," & vbCrLf &
                  "       TB_FABRICANTE.NRO_AGENCIA, " & vbCrLf &
                  "       TB_FABRICANTE.NRO_CONTA, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_EMAIL, " & vbCrLf &
                  "       TB_FABRICANTE.DSC_SITE, " & vbCrLf &
                  "       TB_FABRICANTE.UF, " & vbCrLf &
                  "       TB_FABRICANTE.NRO_BANCO, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_CONSIGNADO, " & vbCrLf &
                  "       TB_FABRICANTE.FLAG_ESTOQUE, " & vbCrLf &
                  "       TB_TIPO_FABRICANTE.DSC_TIPO_FABRICANTE, " & vbCrLf &
                  "       TB_UF.DSC_UF, " & vbCrLf &
                  "       TB_CEP.COD_MUNICIPIO, " & vbCrLf &
                  "       ' ' AS COD_SUFRAMA " & vbCrLf &
                  "    FROM " & vbCrLf &
                  "       TB_FABRICANTE " & vbCrLf &
                  "    LEFT OUTER JOIN TB_UF ON " & vbCrLf &
                  "       TB_UF.UF = TB_FABRICANTE.UF " & vbCrLf &
                  "    LEFT OUTER JOIN TB_TIPO_FABRICANTE ON " & vbCrLf &
                  "       TB_FABRICANTE.COD_TIPO_FABRICANTE = " & vbCrLf &
                  "       TB_TIPO_FABRICANTE.COD_TIPO_FABRICANTE " & vbCrLf &
                  "    LEFT OUTER JOIN TB_CEP ON " & vbCrLf &
                  "       TB_FABRICANTE.NRO_CEP = TB_CEP.NRO_CEP " & vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Finds notes by number, store and NFe model, optionally narrowed by series and by one
    ''' calendar day. It returns amount, date text in style 103 (dd/mm/yyyy) and time in style 114
    ''' trimmed to hh:mi:ss.
    ''' </summary>
    Public Shared Function SelectNFe(sNota As String, sData As String, sLoja As String, sNroModelo As String, sNroSerie As String) As String
        Dim sTxtSql As String

        Try
            ' Model and series are compared after CONVERT(INT, ...) on both sides, so '01' and '1'
            ' match. A non-numeric value makes the conversion fail. The WHERE on TB_NFE.NRO_MODELO
            ' drops notes without a TB_NFE row. DISTINCT collapses repeats that arise when several
            ' TB_NFE rows share the store and number.
            sTxtSql = "SELECT DISTINCT   N.COD_LOJA," & vbCrLf &
                      "  N.COD_RELACIONA," & vbCrLf &
                      "  N.FLAG_RELACIONA," & vbCrLf &
                      "  N.FLAG_SITUACAO," & vbCrLf &
                      "  N.IDE_NOTA," & vbCrLf &
                      "  N.NRO_SERIE," & vbCrLf &
                      "  N.NRO_NOTA," & vbCrLf &
                      "  N.NRO_CNPJ," & vbCrLf &
                      "  ISNULL(CONVERT(DECIMAL(18, 2),N.VLR_LIQUIDO),0) AS VLR_LIQUIDO, " & vbCrLf &
                      "  N.DTA_HRA_NOTA," & vbCrLf &
                      "  CONVERT(VARCHAR,N.DTA_HRA_NOTA, 103) AS DATA, " & vbCrLf &
                      "  CONVERT(CHAR(8),N.DTA_HRA_NOTA, 114) AS HORAS " & vbCrLf &
                      "FROM TB_NOTA N" & vbCrLf &
                      "  LEFT OUTER JOIN TB_NFE" & vbCrLf &
                      "     ON TB_NFE.COD_LOJA = N.COD_LOJA " & vbCrLf &
                      "     AND TB_NFE.NRO_NFE = N.NRO_NOTA" & vbCrLf &
                      "  WHERE NRO_NOTA = '" & SqlTexto(sNota) & "'" & vbCrLf &
                      "     AND N.COD_LOJA = '" & SqlTexto(sLoja) & "'" & vbCrLf &
                      "     AND CONVERT(INT,TB_NFE.NRO_MODELO) =CONVERT(INT,'" & SqlTexto(sNroModelo) & "')"

            ' In Visual Basic a Nothing string compares equal to String.Empty, so both Nothing and
            ' "" skip this filter and the date filter below.
            If sNroSerie <> String.Empty Then
                sTxtSql &= "     AND CONVERT(INT,TB_NFE.NRO_SERIE) = CONVERT(INT,'" & SqlTexto(sNroSerie) & "')" & vbCrLf
            End If

            ' sData must be a date without a time part. With 01/02/2024 as sData, the range runs
            ' from 00:00:00 through 23:59:59 of that day, both ends included, as read by the
            ' server's date settings.
            If sData <> String.Empty Then
                sTxtSql &= "     AND N.DTA_HRA_NOTA >= '" & SqlTexto(sData) & " 00:00:00'" & vbCrLf &
                          "     AND N.DTA_HRA_NOTA <= '" & SqlTexto(sData) & " 23:59:59'" & vbCrLf
            End If

            ' Appended last so that it follows whichever optional filters were added.
            sTxtSql &= " ORDER BY N.DTA_HRA_NOTA, N.NRO_SERIE, N.NRO_NOTA"

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Returns the iQtRegistros newest notes of a store issued within the last iDias days, or all
    ''' of them when iQtRegistros is 0 (as the DANFE reprint asks). Subtracting an integer from GETDATE()
    ''' counts days, so 30 means from the same time of day 30 days ago.
    ''' </summary>
    Public Shared Function SelectNotaEmitidas(iQtRegistros As Integer, iDias As Integer, sCodLoja As String) As String
        Dim sTxtSql As String = ""

        ' A count of 50 produces "select top 50". A count of 0 or below produces plain "select",
        ' with no TOP. Both numbers are interpolated as integers, so no quoting is needed.
        sTxtSql &= " select " & If(iQtRegistros > 0, "top " & iQtRegistros.ToString(), "") & vbCrLf &
                       "       dta_emissao, " & vbCrLf &
                       "       nro_nota, " & vbCrLf &
                       "       key_eletronica, " & vbCrLf &
                       "       dsc_fantasia_trans " & vbCrLf &
                       "    from " & vbCrLf &
                       "      tb_nota " & vbCrLf &
                       "    where " & vbCrLf &
                       "       cod_loja = '" & SqlTexto(sCodLoja) & "' and " & vbCrLf &
                       "       dta_emissao >= (GETDATE() - " & iDias.ToString() & ") " & vbCrLf &
                       "    order by " & vbCrLf &
                       "       dta_emissao desc"
        Return sTxtSql
    End Function

    ''' <summary>
    ''' Lists authorized-looking notes for a store from sData onward for the filter screen. Only
    ''' notes with a non-empty electronic key, a positive value, and a recipient CNPJ found in
    ''' clients or manufacturers are returned. Note number, series and recipient name are optional
    ''' filters, and rows come newest first.
    ''' </summary>
    Public Shared Function SelectNotaEmitidas(sCodLoja As String, sDestinatario As String, sNroNota As String, sSerie As String, sData As String) As String
        Dim sTxtSql As String = ""

        ' Turning Nothing into "" makes the optional-filter tests below read plainly; SqlTexto
        ' already maps Nothing to "" for the store and date.
        sDestinatario = If(sDestinatario Is Nothing, "", sDestinatario)
        sNroNota = If(sNroNota Is Nothing, "", sNroNota)
        sSerie = If(sSerie Is Nothing, "", sSerie)

        ' dsc_razao prefers the client's razao_social when it is non-empty and otherwise falls
        ' back to the manufacturer's dsc_razao. path_pdf and path_xml are returned as empty
        ' strings. The CNPJ joins can repeat a note when several client or manufacturer rows share
        ' its CNPJ.
        sTxtSql &= " select " & vbCrLf &
                   "       ntf.dta_emissao, " & vbCrLf &
                   "       ntf.nro_nota, " & vbCrLf &
                   "       ntf.nro_serie, " & vbCrLf &
                   "       isnull(ntf.key_eletronica, '') as key_eletronica, " & vbCrLf &
                   "       case when isnull(cdt.razao_social, '') <> '' " & vbCrLf &
                   "          then " & vbCrLf &
                   "             cdt.razao_social " & vbCrLf &
                   "          else " & vbCrLf &
                   "             [for].dsc_razao " & vbCrLf &
                   "          end as dsc_razao, " & vbCrLf &
                   "       isnull(ntf.vlr_nota, 0.0000) as vlr_nota, " & vbCrLf &
                   "       '' as path_pdf, " & vbCrLf &
                   "       '' as path_xml " & vbCrLf &
                   "    from " & vbCrLf &
                   "       tb_nota ntf With(nolock) " & vbCrLf &
                   "    left outer join tb_cliente cdt With(nolock) On " & vbCrLf &
                   "       ntf.nro_cnpj = cdt.cnpj_cpf " & vbCrLf &
                   "    left outer join tb_fabricante [for] With(nolock) On " & vbCrLf &
                   "       ntf.nro_cnpj = [for].cnpjcpf " & vbCrLf &
                   "    where " & vbCrLf &
                   "       ntf.cod_loja = '" & SqlTexto(sCodLoja) & "' and " & vbCrLf &
                   "       ntf.dta_emissao >= '" & SqlTexto(sData) & " 00:00:00' and " & vbCrLf &
                   "       isnull(ntf.key_eletronica, '') <> '' and " & vbCrLf &
                   "       isnull(ntf.vlr_nota, 0) > 0 and " & vbCrLf &
                   "       (isnull(cdt.cnpj_cpf, '') <> '' or isnull([for].cnpjcpf, '') <> '') " & vbCrLf

        ' Both filters compare the stored text exactly, so '00123' does not match '123'.
        If sNroNota <> String.Empty Then
            sTxtSql &= "    and ntf.nro_nota = '" & SqlTexto(sNroNota) & "' " & vbCrLf
        End If
        If sSerie <> String.Empty Then
            sTxtSql &= "    and ntf.nro_serie = '" & SqlTexto(sSerie) & "' " & vbCrLf
        End If
        ' This is a prefix search on either name: 'abc' matches names starting with abc. A % or _
        ' in the input widens the match, because SqlTexto escapes only quotes.
        If sDestinatario <> String.Empty Then
            sTxtSql &= "    and ("
            sTxtSql &= "[cdt].razao_social like '" & SqlTexto(sDestinatario) & "%' or [for].dsc_razao like '" & SqlTexto(sDestinatario) & "%'"
            sTxtSql &= ")" & " " & vbCrLf
        End If

        sTxtSql &= "    order by " & vbCrLf &
                   "       ntf.dta_emissao desc" & vbCrLf & " " & vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Lists sales in status 'Q' or 'A' for a store from sDtaHraVenda onward that have a linked
    ''' note, with the client trade name from the sale's 'I' data row and the consumer code. An
    ''' optional sale number narrows the list. Rows come newest sale first, then highest note
    ''' number.
    ''' </summary>
    Public Shared Function SelectNotaEmitidasCHK(sCodLoja As String, sDtaHraVenda As String, sNroVenda As String) As String
        Dim sTxtSql As String = ""

        ' Nothing becomes "" and spaces are trimmed, so a blank entry skips the sale-number
        ' filter.
        sNroVenda = If(sNroVenda, "").Trim()
        ' The test isnull(ntf.nro_nota, '') <> '' drops sales whose note join found nothing as
        ' well as notes with a blank number, so only sales that already have a note appear.
        sTxtSql &= " select " & vbCrLf &
                   "       v.dta_hra_venda, " & vbCrLf &
                   "       ntf.nro_nota, " & vbCrLf &
                   "       v.nro_venda, " & vbCrLf &
                   "       c.nome_fantasia, " & vbCrLf &
                   "       isnull(dv.cod_consumidor, '') as cod_consumidor, " & vbCrLf &
                   "       v.vlr_venda " & vbCrLf &
                   "    from " & vbCrLf &
                   "       tb_vendas v with(nolock) " & vbCrLf &
                   "    left outer join tb_dados_vendas dv with(nolock) on " & vbCrLf &
                   "       dv.nro_venda = v.nro_venda and " & vbCrLf &
                   "       dv.dta_hra_venda = v.dta_hra_venda and" & vbCrLf &
                   "       dv.cod_loja = v.cod_loja and" & vbCrLf &
                   "       dv.flg_dados_vendas = 'I'" & vbCrLf &
                   "    left outer join tb_cliente c with(nolock) on " & vbCrLf &
                   "       c.cod_cliente = dv.cod_cliente " & vbCrLf &
                   "    left outer join tb_consumidor_princ cp with(nolock) on " & vbCrLf &
                   "       cp.cod_cliente = c.cod_cliente and " & vbCrLf &
                   "       cp.cod_consumidor = dv.cod_consumidor " & vbCrLf &
                   "    left outer join tb_nota ntf with(nolock) on " & vbCrLf &
                   "       v.cod_loja = ntf.cod_loja " & vbCrLf &
                   "       and v.ide_nota = ntf.ide_nota " & vbCrLf &
                   "    where " & vbCrLf &
                   "       v.dta_hra_venda >= '" & SqlTexto(sDtaHraVenda) & "' " & vbCrLf &
                   "       and v.sts_venda in ('Q', 'A') " & vbCrLf &
                   "       and isnull(ntf.nro_nota, '') <> '' " & vbCrLf &
                   "       and isnull(v.vlr_venda, 0) > 0 " & vbCrLf &
                   "       and v.cod_loja = '" & SqlTexto(sCodLoja) & "' " & vbCrLf

        If sNroVenda <> "" Then
            sTxtSql &= "       and v.nro_venda = '" & SqlTexto(sNroVenda) & "' " & vbCrLf
        End If

        sTxtSql &= "    order by " & vbCrLf &
                   "       v.dta_hra_venda desc, " & vbCrLf &
                   "       ntf.nro_nota desc " & vbCrLf &
                   " " & vbCrLf

        Return sTxtSql
    End Function

    Public Shared Function SelectNotaParaComprovante()
        Dim sTxtSql As String = ""

        sTxtSql &= " select " & vbCrLf &
                   "      ntf.cod_loja, " & vbCrLf &
                   "      ntf.dta_hra_nota, " & vbCrLf &
                   "      ntf.nro_serie, " & vbCrLf &
                   "      ntf.nro_nota, " & vbCrLf &
                   "      ntf.key_eletronica, " & vbCrLf &
                   "      isnull(ntf.nro_protocolo, '') as nro_protocolo, " & vbCrLf &
                   "      isnull(ntf.nro_protocolo_comprovante, '') as nro_protocolo_comprovante, " & vbCrLf &
                   "      ntf.cod_relaciona, " & vbCrLf &
                   "      ntf.flag_relaciona, " & vbCrLf &
                   "      ntf.flag_situacao, " & vbCrLf &
                   "      ntf.ide_nota, " & vbCrLf &
                   "      ntf.nro_cnpj, " & vbCrLf &
                   "      isnull(convert(decimal(18, 2), ntf.vlr_nota), 0) as vlr_liquido, " & vbCrLf &
                   "      convert(varchar, ntf.dta_hra_nota, 103) as data, " & vbCrLf &
                   "      convert(char(8), ntf.dta_hra_nota, 114) as horas " & vbCrLf &
                   "    from " & vbCrLf &
                   "       tb_nota ntf with(nolock) " & vbCrLf &
                   "    where " & vbCrLf &
                   "       ntf.cod_loja = @codloja " & vbCrLf &
                   "       and ntf.nro_serie = @nroserie " & vbCrLf &
                   "       and ntf.nro_nota = @nronota " & vbCrLf &
                   "       and ntf.key_eletronica like '%@nrocnpj%' " & vbCrLf &
                   "    order by " & vbCrLf &
                   "       ntf.dta_hra_nota desc " & vbCrLf &
                   " " & vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Lists TB_NFE numbers of a store and series, optionally limited to an inclusive number range,
    ''' in numeric order. The return type is Object holding a String, and the local is inferred as
    ''' String from its initializer.
    ''' </summary>
    Public Shared Function SelectNumeracaoNFe(sCodLoja As String, sNroSerie As String, sNroNFeI As String, sNroNFeF As String)
        Dim sTxtSql = ""

        ' Nothing and "" both become "", so either one skips its bound. For example, "100" and ""
        ' list every number from 100 upward.
        sNroNFeI = If(String.IsNullOrEmpty(sNroNFeI), "", sNroNFeI)
        sNroNFeF = If(String.IsNullOrEmpty(sNroNFeF), "", sNroNFeF)

        ' Store and series go through objSTR.QuotedStr instead of SqlTexto. The range bounds are
        ' quoted text that the server converts to bigint for the comparison with cast(nro_nfe as
        ' bigint).
        sTxtSql &= "select " & vbCrLf &
                   "      nro_nfe, " & vbCrLf &
                   "      cod_loja, " & vbCrLf &
                   "      sts_nfe, " & vbCrLf &
                   "      nro_nfe, " & vbCrLf &
                   "      nro_modelo " & vbCrLf &
                   "   from " & vbCrLf &
                   "      tb_nfe with(nolock) " & vbCrLf &
                   "   where " & vbCrLf &
                   "      cod_loja = " & objSTR.QuotedStr(sCodLoja, True) & " and " & vbCrLf &
                   "      nro_serie = " & vbCrLf & objSTR.QuotedStr(sNroSerie, True) & " " & vbCrLf

        If sNroNFeI <> String.Empty Then
            sTxtSql &= "      and cast(nro_nfe as bigint) >= '" & SqlTexto(sNroNFeI) & "'" & vbCrLf
        End If

        If sNroNFeF <> String.Empty Then
            sTxtSql &= "      and cast(nro_nfe as bigint) <= '" & SqlTexto(sNroNFeF) & "'" & vbCrLf
        End If

        ' Sorting on the bigint cast puts 9 before 10; a plain text sort would put "10" first.
        sTxtSql &= "   order by " & vbCrLf &
                   "      cast(nro_nfe as bigint) " & vbCrLf &
                   vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Finds the fiscal rule for a product and operation. A product-specific row in
    ''' TB_DADOS_OPERACAO wins when one exists; otherwise the general TB_OPERACAO_FISCAL rule for
    ''' the product's classification applies. Both branches add PIS, COFINS, MVA and FCP percentages
    ''' for origin and destination. Their column lists differ (the general branch adds
    ''' FLG_PRINCIPAL, and COD_MVA appears twice), so readers should take columns by name.
    ''' </summary>
    Public Shared Function SelectOperacaoFiscal(sClassificacao As String, sTOperacao As String, sOperacao As String, sFlgEstado As String, sFlgCnpj As String, sCodLoja As String, sProduto As String, sUfDest As String) As String
        Dim sTxtSql As String
        Dim sPerMva As String = String.Empty

        Try

            ' Empty defaults: the CNPJ flag becomes "N" and the state flag "D". Because Nothing
            ' equals String.Empty in Visual Basic, a Nothing argument is also defaulted.
            If sFlgCnpj = String.Empty Then
                sFlgCnpj = "N"
            End If

            If sFlgEstado = String.Empty Then
                sFlgEstado = "D"
            End If

            ' Only "F" picks the interstate MVA column; every other state flag, including the
            ' default "D", uses PER_ESTADUAL. The chosen line is spliced into both branches below.
            If (sFlgEstado = "F") Then
                sPerMva &= "        ISNULL(M.PER_INTER_ESTADUAL,0) AS PER_MVA," & vbCrLf
            Else
                sPerMva &= "        ISNULL(M.PER_ESTADUAL,0) AS PER_MVA," & vbCrLf
            End If

            ' The classification code is found from its description. With no match,
            ' @CODCLASSIFICACAO stays NULL, every "= @CODCLASSIFICACAO" test is not true, and
            ' neither branch returns rows. The variable is VARCHAR(2), so a longer code would be
            ' truncated on assignment.
            sTxtSql = "DECLARE @CODCLASSIFICACAO VARCHAR (2)" & vbCrLf &
                      "  SELECT @CODCLASSIFICACAO=(SELECT TOP 1 COD_CLASSIFICACAO FROM  TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO='" & SqlTexto(sClassificacao) & "')" & vbCrLf

            ' The EXISTS test uses the same six filters as the first branch's WHERE, so the first
            ' branch runs only when it will find at least one product-specific row.
            sTxtSql &= "IF EXISTS (SELECT TOP 1 COD_TRIBUTACAO FROM TB_DADOS_OPERACAO" & vbCrLf &
                       "            WHERE COD_CLASSIFICACAO =@CODCLASSIFICACAO AND" & vbCrLf &
                       "                  FLG_TIPO_OPERACAO ='" & SqlTexto(sTOperacao) & "' AND" & vbCrLf &
                       "                  FLG_OPERACAO ='" & SqlTexto(sOperacao) & "' AND" & vbCrLf &
                       "                  FLG_CGCPF='" & SqlTexto(sFlgCnpj) & "' AND" & vbCrLf &
                       "                  FLG_ESTADO ='" & SqlTexto(sFlgEstado) & "' AND " & vbCrLf &
                       "                  COD_LOJA ='" & SqlTexto(sCodLoja) & "' AND " & vbCrLf &
                       "                  COD_PRODUTO ='" & SqlTexto(sProduto) & "')" & vbCrLf &
                       "BEGIN" & vbCrLf &
                       "   SELECT  DO.COD_CLASSIFICACAO, " & vbCrLf &
                       "         F.COD_CFOP, " & vbCrLf &
                       "         F.DSC_CFOP, " & vbCrLf &
                       "         DO.COD_TRIBUTACAO, " & vbCrLf &
                       "         ISNULL(DO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf &
                       "         OP.COD_SITUACAO," & vbCrLf &
                       "         ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf &
                       "         DO.FLG_TIPO_OPERACAO," & vbCrLf &
                       "         DO.FLG_OPERACAO," & vbCrLf &
                       "         OP.COD_ORIGEM," & vbCrLf &
                       "         OP.COD_MVA, " & vbCrLf &
                       "         DO.FLG_CGCPF," & vbCrLf &
                       "         DO.FLG_ESTADO," & vbCrLf &
                       "         ISNULL(OP.VLR_IPI,0) AS VLR_IPI," & vbCrLf &
                       "         OP.FLG_DEFAULT, " & vbCrLf &
                       "         OP.COD_PIS," & vbCrLf &
                       "         OP.FLG_PIS, " & vbCrLf &
                       "         ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf &
                       "         OP.COD_COFINS," & vbCrLf &
                       "         OP.FLG_COFINS,	" & vbCrLf &
                       "         ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf

            ' This is the first of the two places where sPerMva is appended. The fallback branch
            ' appends it again, so both branches report the same PER_MVA choice.
            sTxtSql &= sPerMva

            ' FCP_ORIGEM reads TB_FCP_UF for the product in the store's own state, found through
            ' TB_EMPRESAS. FCP_DESTINO reads it for sUfDest. Either falls back to 0 when no row
            ' exists.
            sTxtSql &= "         OP.COD_MVA, " & vbCrLf &
                       "         ISNULL(FO.PER_FCP,0) AS FCP_ORIGEM, " & vbCrLf &
                       "         ISNULL(FD.PER_FCP,0) AS FCP_DESTINO " & vbCrLf &
                       "   FROM TB_DADOS_OPERACAO DO" & vbCrLf &
                       "      LEFT OUTER JOIN TB_OPERACAO_FISCAL  OP" & vbCrLf &
                       "         ON OP.COD_CLASSIFICACAO=DO.COD_CLASSIFICACAO " & vbCrLf &
                       "         AND OP.FLG_TIPO_OPERACAO = DO.FLG_TIPO_OPERACAO " & vbCrLf &
                       "         AND OP.FLG_OPERACAO = DO.FLG_OPERACAO" & vbCrLf &
                       "         AND OP.FLG_CGCPF= DO.FLG_CGCPF " & vbCrLf &
                       "         AND OP.FLG_ESTADO = DO.FLG_ESTADO" & vbCrLf &
                       "         AND OP.COD_LOJA = DO.COD_LOJA" & vbCrLf &
                       "      LEFT OUTER JOIN TB_CLASSIFICACAO C" & vbCrLf &
                       "         ON C.COD_CLASSIFICACAO=DO.COD_CLASSIFICACAO " & vbCrLf &
                       "      LEFT OUTER JOIN TB_CFOP F" & vbCrLf &
                       "         ON F.IDE_CFOP=DO.IDE_CFOP " & vbCrLf &
                       "      LEFT OUTER JOIN TB_MVA M" & vbCrLf &
                       "         ON M.COD_MVA=OP.COD_MVA " & vbCrLf &
                       "      LEFT OUTER JOIN TB_COFINS " & vbCrLf &
                       "         ON TB_COFINS.COD_COFINS = OP.COD_COFINS " & vbCrLf &
                       "         AND TB_COFINS.FLAG_COFINS= OP.FLG_OPERACAO " & vbCrLf &
                       "      LEFT OUTER JOIN TB_PIS " & vbCrLf &
                       "         ON TB_PIS.COD_PIS = OP.COD_PIS " & vbCrLf &
                       "         AND TB_PIS.FLAG_PIS = OP.FLG_OPERACAO " & vbCrLf &
                       " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf &
                       " E.COD_LOJA = OP.COD_LOJA " & vbCrLf &
                       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FO ON " & vbCrLf &
                       " FO.COD_PRODUTO = '" & SqlTexto(sProduto) & "' AND " & vbCrLf &
                       " FO.UF = E.UF " & vbCrLf &
                       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FD ON " & vbCrLf &
                       " FD.COD_PRODUTO = '" & SqlTexto(sProduto) & "' AND " & vbCrLf &
                       " FD.UF = '" & SqlTexto(sUfDest) & "' " & vbCrLf &
                       "   WHERE" & vbCrLf &
                       "      DO.COD_CLASSIFICACAO =@CODCLASSIFICACAO AND" & vbCrLf &
                       "      DO.FLG_TIPO_OPERACAO ='" & SqlTexto(sTOperacao) & "' AND" & vbCrLf &
                       "      DO.FLG_OPERACAO ='" & SqlTexto(sOperacao) & "' AND" & vbCrLf &
                       "      DO.FLG_CGCPF='" & SqlTexto(sFlgCnpj) & "' AND" & vbCrLf &
                       "      DO.FLG_ESTADO ='" & SqlTexto(sFlgEstado) & "' AND " & vbCrLf &
                       "      DO.COD_LOJA ='" & SqlTexto(sCodLoja) & "' AND " & vbCrLf &
                       "      DO.COD_PRODUTO ='" & SqlTexto(sProduto) & "'" & vbCrLf &
                       "END" & vbCrLf &
                       "ELSE" & vbCrLf &
                       "BEGIN" & vbCrLf &
                       "   SELECT  " & vbCrLf &
                       "        OP.COD_CLASSIFICACAO," & vbCrLf &
                       "        F.COD_CFOP, " & vbCrLf &
                       "        F.DSC_CFOP, " & vbCrLf &
                       "        OP.COD_TRIBUTACAO," & vbCrLf &
                       "        ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf &
                       "        OP.COD_SITUACAO," & vbCrLf &
                       "        ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf &
                       "        OP.FLG_TIPO_OPERACAO," & vbCrLf &
                       "        OP.FLG_OPERACAO, OP.COD_ORIGEM," & vbCrLf &
                       "        OP.COD_MVA, OP.FLG_CGCPF," & vbCrLf &
                       "        OP.FLG_PRINCIPAL, OP.FLG_ESTADO," & vbCrLf &
                       "        ISNULL(OP.VLR_IPI,0) AS VLR_IPI," & vbCrLf &
                       "        OP.FLG_DEFAULT, OP.COD_PIS," & vbCrLf &
                       "        OP.FLG_PIS, OP.COD_COFINS," & vbCrLf &
                       "        ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf &
                       "        ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf &
                       "        OP.FLG_COFINS," & vbCrLf

            sTxtSql &= sPerMva

            ' The general branch filters only on store, classification, operation type, operation,
            ' state flag and CNPJ flag. Product codes enter only through the FCP joins.
            sTxtSql &= "        OP.COD_MVA," & vbCrLf &
                       "        ISNULL(FO.PER_FCP,0) AS FCP_ORIGEM, " & vbCrLf &
                       "        ISNULL(FD.PER_FCP,0) AS FCP_DESTINO " & vbCrLf &
                       "        FROM TB_OPERACAO_FISCAL OP" & vbCrLf &
                       "           LEFT OUTER JOIN TB_CLASSIFICACAO C" & vbCrLf &
                       "              ON C.COD_CLASSIFICACAO=OP.COD_CLASSIFICACAO " & vbCrLf &
                       "           LEFT OUTER JOIN TB_CFOP F" & vbCrLf &
                       "              ON F.IDE_CFOP=OP.IDE_CFOP " & vbCrLf &
                       "           LEFT OUTER JOIN TB_MVA M" & vbCrLf &
                       "              ON M.COD_MVA=OP.COD_MVA " & vbCrLf &
                       "           LEFT OUTER JOIN TB_COFINS " & vbCrLf &
                       "              ON TB_COFINS.COD_COFINS = OP.COD_COFINS " & vbCrLf &
                       "              AND TB_COFINS.FLAG_COFINS= OP.FLG_OPERACAO " & vbCrLf &
                       "           LEFT OUTER JOIN TB_PIS " & vbCrLf &
                       "              ON TB_PIS.COD_PIS = OP.COD_PIS " & vbCrLf &
                       "             AND TB_PIS.FLAG_PIS= OP.FLG_OPERACAO " & vbCrLf &
                       " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf &
                       " E.COD_LOJA = OP.COD_LOJA " & vbCrLf &
                       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FO ON " & vbCrLf &
                       " FO.COD_PRODUTO = '" & SqlTexto(sProduto) & "' AND " & vbCrLf &
                       " FO.UF = E.UF " & vbCrLf &
                       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FD ON " & vbCrLf &
                       " FD.COD_PRODUTO = '" & SqlTexto(sProduto) & "' AND " & vbCrLf &
                       " FD.UF = '" & SqlTexto(sUfDest) & "' " & vbCrLf &
                       "        WHERE OP.COD_LOJA='" & SqlTexto(sCodLoja) & "'" & vbCrLf &
                       "           AND OP.COD_CLASSIFICACAO = @CODCLASSIFICACAO" & vbCrLf &
                       "           AND OP.FLG_TIPO_OPERACAO ='" & SqlTexto(sTOperacao) & "'" & vbCrLf &
                       "           AND OP.FLG_OPERACAO ='" & SqlTexto(sOperacao) & "'" & vbCrLf &
                       "           AND OP.FLG_ESTADO ='" & SqlTexto(sFlgEstado) & "'" & vbCrLf &
                       "           AND OP.FLG_CGCPF ='" & SqlTexto(sFlgCnpj) & "'" & vbCrLf &
                       "END" & vbCrLf

        Catch ex As Exception
            sTxtSql = String.Empty
        End Try

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Returns Object holding a String. The text lists carriers, meaning TB_FABRICANTE rows of type
    ''' 'T', with NULL text columns returned as ''. The list is ordered by trade name.
    ''' </summary>
    Public Shared Function SelectTransportador(sTransportadora As String)
        Dim sTxtSql

        sTxtSql = " SELECT " & vbCrLf &
                  "       COD_FABRICANTE, " & vbCrLf &
                  "       ISNULL(DSC_FANTASIA, '') AS DSC_FANTASIA, " & vbCrLf &
                  "       ISNULL(DSC_RAZAO, '') AS DSC_RAZAO, " & vbCrLf &
                  "       ISNULL(DSC_MUNICIPIO, '') AS DSC_MUNICIPIO, " & vbCrLf &
                  "       ISNULL(UF, '') AS UF, " & vbCrLf &
                  "       ISNULL(INSCRICAO_ESTADUAL, '') AS INSCRICAO_ESTADUAL, " & vbCrLf &
                  "       ISNULL(CNPJCPF, '') AS CNPJCPF, " & vbCrLf &
                  "       ISNULL(DSC_ENDERECO, '') AS DSC_ENDERECO " & vbCrLf &
                  "    FROM " & vbCrLf &
                  "       TB_FABRICANTE " & vbCrLf &
                  "    WHERE " & vbCrLf &
                  "       (COD_TIPO_FABRICANTE = 'T') "

        ' A search term matches either the exact carrier code or any part of the trade or legal
        ' name, for example 'log' matches every name containing log. An empty or Nothing term
        ' lists every carrier.
        If sTransportadora <> String.Empty Then
            sTxtSql &= " AND " & vbCrLf &
                       "       ( " & vbCrLf &
                       "          COD_FABRICANTE = '" & SqlTexto(sTransportadora) & "' OR " & vbCrLf &
                       "          DSC_FANTASIA LIKE '%" & SqlTexto(sTransportadora) & "%' OR " & vbCrLf &
                       "          DSC_RAZAO LIKE '%" & SqlTexto(sTransportadora) & "%' " & vbCrLf &
                       "       ) " & vbCrLf
        End If

        sTxtSql &= vbCrLf

        sTxtSql &= " ORDER BY " & vbCrLf &
                       "    DSC_FANTASIA " & vbCrLf
        Return sTxtSql
    End Function

    Public Shared Function UpdateEstoque() As String
        Dim sTxtSql As String = ""

        sTxtSql &= " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                       "       QTA_ESTOQUE = @qtaestoquefinalidade, " & vbCrLf &
                       "       DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                       "    WHERE " & vbCrLf &
                       "       COD_LOJA = @codloja AND " & vbCrLf &
                       "       COD_PRODUTO = @codproduto " & vbCrLf &
                       " " & vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Stores the receipt protocol on one note. All five keys must match: store, number, series,
    ''' electronic key and IDE_NOTA. Otherwise no row changes.
    ''' </summary>
    Public Shared Function UpdateNotaComprovante() As String
        Dim sTxtSql As String = ""

        sTxtSql &= " update " & vbCrLf &
                   "      tb_nota " & vbCrLf &
                   "   set " & vbCrLf &
                   "      nro_protocolo_comprovante = @nroprotocolocomprovante, " & vbCrLf &
                   "      dta_ult_alteracao = getdate() " & vbCrLf &
                   "   where " & vbCrLf &
                   "      cod_loja = @codloja " & vbCrLf &
                   "      and nro_nota = @nronota " & vbCrLf &
                   "      and nro_serie = @nroserie " & vbCrLf &
                   "      and key_eletronica = @keyeletronica " & vbCrLf &
                   "      and ide_nota = @idenota " & vbCrLf &
                   " " & vbCrLf

        Return sTxtSql
    End Function

    ''' <summary>
    ''' Builds a stock correction for one product with all values embedded as literals. sOperacao
    ''' "S" adds dQtd back to QTA_ESTOQUE, and any other value subtracts it.
    ''' </summary>
    Public Shared Function VoltaEstoque(sLoja As String, sProduto As String, sOperacao As String, dQtd As Decimal, sUser As String) As String
        Dim sTxtSql As String

        sTxtSql = "UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf

        If sOperacao = "S" Then
            ' Decimal.ToString() follows the current culture. Swapping the comma for a dot turns
            ' 2,5 into 2.5, which SQL reads as a number. The default format has no group
            ' separators, so no other character needs handling.
            sTxtSql &= " QTA_ESTOQUE = QTA_ESTOQUE + " & Replace(dQtd.ToString(), ",", ".") & ", " & vbCrLf
        Else
            sTxtSql &= " QTA_ESTOQUE = QTA_ESTOQUE - " & Replace(dQtd.ToString(), ",", ".") & ", " & vbCrLf
        End If

        sTxtSql &= " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_PRODUTO = '" & SqlTexto(sProduto) & "' AND " & vbCrLf &
                   " COD_LOJA = '" & SqlTexto(sLoja) & "' " & vbCrLf

        ' The change is also logged in TB_INFO_ESTOQUE as an 'M' row. A row for the same product
        ' and store dated today with DTA_DOWN still NULL has dQtd added. Otherwise a new row is
        ' inserted.
        sTxtSql &= " IF NOT EXISTS( " &
                   "SELECT COD_PRODUTO FROM TB_INFO_ESTOQUE " &
                   " WHERE " &
                   " COD_PRODUTO = '" & SqlTexto(sProduto) & "' AND " &
                   " FLG_INFO_ESTOQUE = 'M' AND " &
                   " COD_LOJA = '" & SqlTexto(sLoja) & "' AND " &
                   " CONVERT(DATE, DTA_INFO_ESTOQUE) = CONVERT(DATE, GETDATE()) AND " &
                   " DTA_DOWN IS NULL" &
                   ") " & vbCrLf &
                    " BEGIN " & vbCrLf

        ' The logged quantity is dQtd as given, without sign, whichever way the stock moved. The
        ' row is written with FLG_MOVIMENTACAO 'E' and FLG_STATUS 'A'.
        sTxtSql &= " INSERT INTO TB_INFO_ESTOQUE ( " & vbCrLf &
                    " COD_PRODUTO," & vbCrLf &
                    " FLG_MOVIMENTACAO," & vbCrLf &
                    " QTA_INFO_ESTOQUE," & vbCrLf &
                    " FLG_INFO_ESTOQUE," & vbCrLf &
                    " FLG_STATUS," & vbCrLf &
                    " COD_LOJA," & vbCrLf &
                    " DTA_INFO_ESTOQUE," & vbCrLf &
                    " COD_USUARIO)" & vbCrLf &
                    " VALUES ( " & vbCrLf &
                    " '" & SqlTexto(sProduto) & "', " & vbCrLf &
                    " 'E', " & vbCrLf &
                    "" & dQtd.ToString().Replace(",", ".") & ", " & vbCrLf &
                    " 'M', " & vbCrLf &
                    " 'A', " & vbCrLf &
                    " '" & SqlTexto(sLoja) & "', " & vbCrLf &
                    " GETDATE() ," & vbCrLf &
                    " '" & SqlTexto(sUser) & "' ) " & vbCrLf

        sTxtSql &= " END " & vbCrLf &
                    " ELSE " & vbCrLf &
                    " BEGIN " & vbCrLf

        ' Uses the same five conditions as the NOT EXISTS test above, so the row that test found
        ' is the one whose QTA_INFO_ESTOQUE grows by dQtd.
        sTxtSql &= " UPDATE TB_INFO_ESTOQUE SET " & vbCrLf &
                   " QTA_INFO_ESTOQUE = QTA_INFO_ESTOQUE + " & dQtd.ToString().Replace(",", ".") & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_PRODUTO = '" & SqlTexto(sProduto) & "' AND " & vbCrLf &
                   " FLG_INFO_ESTOQUE = 'M' AND " & vbCrLf &
                   " COD_LOJA = '" & SqlTexto(sLoja) & "' AND " & vbCrLf &
                   " CONVERT(DATE, DTA_INFO_ESTOQUE) = CONVERT(DATE, GETDATE()) AND " & vbCrLf &
                   " DTA_DOWN IS NULL " & vbCrLf

        sTxtSql &= " END " & vbCrLf

        Return sTxtSql
    End Function

End Class
