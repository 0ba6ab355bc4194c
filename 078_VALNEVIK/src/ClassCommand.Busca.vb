' Builds T-SQL query text for one store's kits, stock curves, cash movements, invoices, payments,
' settled titles, terminals, financial titles, last sale day and sales, and returns it as a string
' without running it. Each Shared method stands alone and shares no state, so the caller picks a
' builder, executes the text it gets back and reads the columns by the names and aliases chosen
' here. String arguments go through EscapaTexto before being placed between single quotes, and
' every table is read WITH NOLOCK. Some builders wrap their work in Try and return String.Empty on
' failure, so callers of those must check for an empty result.
Imports VALNEVIK.ClassGeral
Imports VALNEVIK.ClassPortas
Imports System.IO.Ports

Partial Public Class ClassCommand

    ''' <summary>
    ''' Has no As clause, so its declared return type is Object even though the value returned is
    ''' the SQL string. The sCodProduto argument is compared with K.COD_KIT, not K.COD_PRODUTO, so
    ''' the rows come from TB_KIT entries of that kit code, and each row's own COD_PRODUTO is what
    ''' the product tables are joined on.
    ''' </summary>
    Public Shared Function BuscaKit(sCodProduto As String, sCodLoja As String)

        Dim sSQL As String

        ' TB_KIT drives the query and every other table is LEFT OUTER JOINed, so a kit row still
        ' comes back when its product, stock, classification, fiscal operation or CFOP is missing;
        ' those columns are then NULL and the reader must allow for DBNull. Stock and fiscal
        ' operation are matched on the kit row's store, and only fiscal operations flagged
        ' FLG_PRINCIPAL = 'S' are joined.
        sSQL = " SELECT " & vbCrLf &
               " PB.DSC_PRODUTO, " & vbCrLf &
               " PB.COD_UNIDADE, " & vbCrLf &
               " PE.QTA_EMBALAGEM, " & vbCrLf &
               " PE.VALOR_COMPRA, " & vbCrLf &
               " PE.VALOR_VENDA, " & vbCrLf &
               " PE.VALOR_PMU, " & vbCrLf &
               " K.COD_KIT, " & vbCrLf &
               " K.COD_LOJA, " & vbCrLf &
               " K.COD_PRODUTO, " & vbCrLf &
               " K.DTA_ULT_ALTERACAO, " & vbCrLf &
               " K.QTA_PEDIDO, " & vbCrLf &
               " C.COD_CLASSIFICACAO, " & vbCrLf &
               " C.DSC_CLASSIFICACAO, " & vbCrLf &
               " O.COD_MVA, " & vbCrLf &
               " O.COD_ORIGEM, " & vbCrLf &
               " O.COD_SITUACAO, " & vbCrLf &
               " O.VLR_IPI, " & vbCrLf &
               " O.COD_PIS, " & vbCrLf &
               " O.COD_COFINS, " & vbCrLf &
               " O.COD_TRIBUTACAO, " & vbCrLf &
               " O.PER_TRIBUTACAO, " & vbCrLf &
               " CF.COD_CFOP " & vbCrLf &
               " FROM TB_KIT K (NOLOCK) " & vbCrLf &
               " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf &
               " PB.COD_PRODUTO = K.COD_PRODUTO " & vbCrLf &
               " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf &
               " PE.COD_PRODUTO = K.COD_PRODUTO AND " & vbCrLf &
               " PE.COD_LOJA = K.COD_LOJA " & vbCrLf &
               " LEFT OUTER JOIN TB_CLASSIFICACAO C (NOLOCK) ON " & vbCrLf &
               " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf &
               " LEFT OUTER JOIN TB_OPERACAO_FISCAL O (NOLOCK) ON " & vbCrLf &
               " O.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbCrLf &
               " O.COD_LOJA = K.COD_LOJA AND " & vbCrLf &
               " O.FLG_PRINCIPAL = 'S' " & vbCrLf &
               " LEFT OUTER JOIN TB_CFOP CF (NOLOCK) ON " & vbCrLf &
               " CF.IDE_CFOP = O.IDE_CFOP  " & vbCrLf &
               " WHERE " & vbCrLf &
               " K.COD_LOJA = '" & EscapaTexto(sCodLoja) & "' AND " & vbCrLf &
               " K.COD_KIT = '" & EscapaTexto(sCodProduto) & "' " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Returns the curve and rank columns for every TB_PRODUTO_ESTOQUE row of the store, with no
    ''' product or date filter, so the result size grows with the store's whole stock table.
    ''' </summary>
    Public Shared Function BuscaMensal(sCodLoja As String) As String

        Dim sSQL As String

        sSQL = " SELECT " & vbCrLf &
               " COD_LOJA, " & vbCrLf &
               " COD_PRODUTO, " & vbCrLf &
               " CURVA_ABCQ, " & vbCrLf &
               " CURVA_ABCV, " & vbCrLf &
               " CURVA_RANKQ, " & vbCrLf &
               " CURVA_RANKV " & vbCrLf &
               " FROM " & vbCrLf &
               " TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf &
               " WHERE " & vbCrLf &
               " COD_LOJA = '" & EscapaTexto(sCodLoja) & "' " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Declared without As, so it returns Object holding the SQL string. Lists cash movements of
    ''' the store from the given moment onward, oldest first, so a caller can replay them in time
    ''' order.
    ''' </summary>
    Public Shared Function BuscaMovimentacao(ByVal sCodLoja As String, ByVal sDtFatat As String)

        Dim sSQL As String

        sSQL = " SELECT " & vbCrLf & _
                 "   COD_CLIENTE, " & vbCrLf & _
                 "   COD_LOJA, " & vbCrLf & _
                 "   DTA_HRA_MOVCAIXA, " & vbCrLf & _
                 "   DTA_HRA_VENDA, " & vbCrLf & _
                 "   NRO_MOVCAIXA, " & vbCrLf & _
                 "   COD_CAIXA, " & vbCrLf & _
                 "   DSC_MOVCAIXA, " & vbCrLf & _
                 "   TIPO_MOVCAIXA, " & vbCrLf & _
                 "   VLR_MOVCAIXA, " & vbCrLf & _
                 "   COD_MEIO_PAGAMENTO, " & vbCrLf & _
                 "   COD_RELACIONADO, " & vbCrLf & _
                 "   FLG_RELACIONADO " & vbCrLf & _
                 " FROM TB_CAIXA (NOLOCK) " & vbCrLf & _
                 " WHERE " & vbCrLf & _
                 "   COD_LOJA = '" & EscapaTexto(sCodLoja) & "' AND " & vbCrLf & _
                 "  DTA_HRA_MOVCAIXA >= '" & EscapaTexto(sDtFatat) & "'  " & vbCrLf & _
                 "  ORDER BY DTA_HRA_MOVCAIXA "

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists the invoices of one store whose DTA_ULT_ALTERACAO falls on the day given in sData,
    ''' ordered by that change time. NULL quantity and value columns are turned into 0 by ISNULL so
    ''' the reader gets numbers instead of DBNull.
    ''' </summary>
    Public Shared Function BuscaNota(sCodloja As String, sData As String) As String

        Dim sSQL As String

        Try

            sSQL = "SELECT COD_LOJA," & vbCrLf &
                   "  COD_RELACIONA," & vbCrLf &
                   "  COD_FRETE," & vbCrLf &
                   "  COD_MAQ," & vbCrLf &
                   "  COD_USUARIO_SISTEMA," & vbCrLf &
                   "  DSC_ADICIONAL," & vbCrLf &
                   "  DSC_BAIRRO," & vbCrLf &
                   "  DSC_COMPLEMENTO_TRANS," & vbCrLf &
                   "  DSC_ENDERECO_TRANS," & vbCrLf &
                   "  DSC_FANTASIA_TRANS," & vbCrLf &
                   "  DSC_INSCRICAO_TRANS," & vbCrLf &
                   "  DSC_MARCA_TRANS," & vbCrLf &
                   "  DSC_MUNICIPIO_TRANS," & vbCrLf &
                   "  DTA_EMISSAO," & vbCrLf &
                   "  DTA_HRA_NOTA," & vbCrLf &
                   "  DTA_VENCIMENTO," & vbCrLf &
                   "  DTA_ULT_ALTERACAO," & vbCrLf &
                   "  FLAG_SITUACAO," & vbCrLf &
                   "  FLAG_RELACIONA," & vbCrLf &
                   "  FLAG_OPERACAO," & vbCrLf &
                   "  IDE_PEDIDO," & vbCrLf &
                   "  IDE_NOTA," & vbCrLf &
                   "  KEY_ELETRONICA," & vbCrLf &
                   "  KEY_VALIDACAO," & vbCrLf &
                   "  NRO_CEP," & vbCrLf &
                   "  NRO_CFOP," & vbCrLf &
                   "  NRO_CNPJ," & vbCrLf &
                   "  NRO_CNPJ_TRANS," & vbCrLf &
                   "  NRO_FONE_TRANS," & vbCrLf &
                   "  NRO_MODELO," & vbCrLf &
                   "  NRO_NOTA," & vbCrLf &
                   "  NRO_PERIODO," & vbCrLf &
                   "  NRO_SERIE," & vbCrLf &
                   "  NRO_SSERIE," & vbCrLf &
                   "  NRO_TRANS," & vbCrLf &
                   "  PLC_VEICULO," & vbCrLf &
                   "  UF_NOTA," & vbCrLf &
                   "  UF_TRANS," & vbCrLf &
                   "  UF_ENDERECO," & vbCrLf &
                   "  ISNULL(QTA_PRODUTO,0) AS QTA_PRODUTO," & vbCrLf &
                   "  ISNULL(QTA_ITENS,0) AS QTA_ITENS, " & vbCrLf &
                   "  ISNULL(QTA_PARCELA,0) AS QTA_PARCELA," & vbCrLf &
                   "  ISNULL(QTA_TRANS,0) AS QTA_TRANS," & vbCrLf &
                   "  ISNULL(QTA_PESO_LIQUIDO,0) AS QTA_PESO_LIQUIDO," & vbCrLf &
                   "  ISNULL(QTA_PESO_BRUTO,0) AS QTA_PESO_BRUTO," & vbCrLf &
                   "  ISNULL(VLR_BASE,0) AS VLR_BASE," & vbCrLf &
                   "  ISNULL(VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA," & vbCrLf &
                   "  ISNULL(VLR_BRUTO,0) AS VLR_BRUTO," & vbCrLf &
                   "  ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO," & vbCrLf &
                   "  ISNULL(VLR_DESPESAS,0) AS VLR_DESPESAS," & vbCrLf &
                   "  ISNULL(VLR_FRETE,0) AS VLR_FRETE," & vbCrLf &
                   "  ISNULL(VLR_FRETE_TRANS,0) AS VLR_FRETE_TRANS," & vbCrLf &
                   "  ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf &
                   "  ISNULL(VLR_ICMS,0) AS VLR_ICMS," & vbCrLf &
                   "  ISNULL(VLR_ISENTO,0) AS VLR_ISENTO," & vbCrLf &
                   "  ISNULL(VLR_NOTA,0) AS VLR_NOTA," & vbCrLf &
                   "  ISNULL(VLR_OUTROS,0) AS VLR_OUTROS, " & vbCrLf &
                   "  ISNULL(VLR_PARCELA,0) AS VLR_PARCELA," & vbCrLf &
                   "  ISNULL(VLR_REPASSE,0) AS VLR_REPASSE, " & vbCrLf &
                   "  ISNULL(VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf &
                   "  ISNULL(VLR_SEGU,0) AS VLR_SEGU, " & vbCrLf &
                   "  ISNULL(VLR_SUBSTITUIDO,0) AS VLR_SUBSTITUIDO," & vbCrLf &
                   "  ISNULL(VLR_DESCONTO_GERAL,0) AS VLR_DESCONTO_GERAL," & vbCrLf &
                   "  ISNULL(VLR_IPI,0) AS VLR_IPI" & vbCrLf &
                   "  FROM TB_NOTA (NOLOCK) " & vbCrLf &
                   " WHERE" & vbCrLf &
                   "     DTA_ULT_ALTERACAO>='" & EscapaTexto(sData) & " 00:00:00' AND" & vbCrLf &
                   "     DTA_ULT_ALTERACAO<='" & EscapaTexto(sData) & " 23:59:59' AND" & vbCrLf &
                   "     COD_LOJA='" & EscapaTexto(sCodloja) & "' " & vbCrLf &
                   "  ORDER BY DTA_ULT_ALTERACAO " & vbCrLf

        Catch ex As Exception

            ' Any exception while building the text yields an empty string rather than
            ' propagating, so the caller has to treat an empty result as "no query".
            sSQL = String.Empty

        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Declared without As, so it returns Object holding the SQL string. All three keys are matched
    ''' with equality, so sDtMov must equal the stored DTA_HRA_MOVIMENTACAO exactly, including its
    ''' time part, or no row is returned.
    ''' </summary>
    Public Shared Function BuscaPagamento(sCodLoja As String, sNroMov As String, sDtMov As String)

        Dim sSQL As String

        ' Numeric columns are defaulted to 0 and the related-code and TEF text columns to an empty
        ' string, so the reader can use them without DBNull checks.
        sSQL = " SELECT " & vbCrLf &
               " NRO_PAGAMENTO, " & vbCrLf &
               " COD_LOJA, " & vbCrLf &
               " DTA_HRA_MOVIMENTACAO, " & vbCrLf &
               " IDE_SEQFIS, " & vbCrLf &
               " COD_MEIO_PAGAMENTO, " & vbCrLf &
               " COD_CLIENTE, " & vbCrLf &
               " COD_CONSUMIDOR, " & vbCrLf &
               " ISNULL(VLR_PAGAMENTO,0) AS VLR_PAGAMENTO, " & vbCrLf &
               " ISNULL(QTD_PARCELAS,0) AS QTD_PARCELAS, " & vbCrLf &
               " COD_USUARIO_SISTEMA, " & vbCrLf &
               " STS_PAGAMENTO ," & vbCrLf &
               " ISNULL(COD_RELACIONADO,'') AS COD_RELACIONADO, " & vbCrLf &
               " ISNULL(FLG_RELACIONADO,'') AS FLG_RELACIONADO, " & vbCrLf &
               " ISNULL(TEF_COD_TEF,'') AS TEF_COD_TEF," & vbCrLf &
               " ISNULL(TEF_NOME_PRODUTO,'') AS TEF_NOME_PRODUTO," & vbCrLf &
               " ISNULL(TEF_NRO_NSU,'') AS TEF_NRO_NSU," & vbCrLf &
               " ISNULL(TEF_FINALIZACAO,'') AS TEF_FINALIZACAO," & vbCrLf &
               " ISNULL(TEF_NRO_AUTORIZACAO,'') AS TEF_NRO_AUTORIZACAO " & vbCrLf &
               " FROM TB_PAGAMENTOS (NOLOCK) " & vbCrLf &
               " WHERE " & vbCrLf &
               " NRO_PAGAMENTO = '" & EscapaTexto(sNroMov) & "' AND  " & vbCrLf &
               " COD_LOJA = '" & EscapaTexto(sCodLoja) & "' AND  " & vbCrLf &
               " DTA_HRA_MOVIMENTACAO = '" & EscapaTexto(sDtMov) & "' " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Declared without As, so it returns Object holding the SQL string. Selects titles with
    ''' FLG_TITULO_FINANCEIRO = 'C' for the store that were either paid, or whose matching cash
    ''' movement was changed, between sDtPag and the end of that same day.
    ''' </summary>
    Public Shared Function BuscaQuitacao(sDtPag As String, sCodLoja As String)

        Dim sSQL As String

        ' The cash row is LEFT OUTER JOINed on title number, payment moment, client and store.
        ' When no cash row matches, C.DTA_ULT_ALTERACAO is NULL, so only the payment-date half of
        ' the OR can select the title.
        sSQL = " SELECT " & vbCrLf &
               " T.STS_TITULO_FINANCEIRO, " & vbCrLf &
               " T.NRO_TITULO_FINANCEIRO, " & vbCrLf &
               " T.DSC_OBSERVACAO, " & vbCrLf &
               " T.DTA_PAGAMENTO, " & vbCrLf &
               " T.COD_RELACIONADO, " & vbCrLf &
               " T.FLG_TITULO_FINANCEIRO, " & vbCrLf &
               " T.VLR_PAGAMENTO, " & vbCrLf &
               " ISNULL(T.VLR_DESCONTO,0) AS VLR_DESCONTO, " & vbCrLf &
               " ISNULL(T.VLR_ACRESCIMO,0) AS VLR_ACRESCIMO, " & vbCrLf &
               " ISNULL(T.VLR_JUROS,0) AS VLR_JUROS, " & vbCrLf &
               " T.COD_LOJA, " & vbCrLf &
               " T.FLG_BOLETO " & vbCrLf &
               " From TB_TITULO_FINANCEIRO T (NOLOCK) " & vbCrLf &
               " LEFT OUTER JOIN TB_CAIXA C (NOLOCK) ON " & vbCrLf &
               " C.NRO_MOVCAIXA = T.NRO_TITULO_FINANCEIRO And " & vbCrLf &
               " C.DTA_HRA_MOVCAIXA = T.DTA_PAGAMENTO AND " & vbCrLf &
               " C.COD_CLIENTE = T.COD_RELACIONADO And " & vbCrLf &
               " C.COD_LOJA = T.COD_LOJA " & vbCrLf &
               " WHERE " & vbCrLf &
               " T.FLG_TITULO_FINANCEIRO = 'C' AND " & vbCrLf &
               " T.COD_LOJA = '" & EscapaTexto(sCodLoja) & "' AND " & vbCrLf &
               " ((T.DTA_PAGAMENTO >= '" & EscapaTexto(sDtPag) & "' AND " & vbCrLf &
               "   T.DTA_PAGAMENTO <= '" & EscapaTexto(sDtPag.Substring(0, 8)) & " 23:59:59') OR " & vbCrLf &
               "  (C.DTA_ULT_ALTERACAO >= '" & EscapaTexto(sDtPag) & "' AND " & vbCrLf &
               "   C.DTA_ULT_ALTERACAO <= '" & EscapaTexto(sDtPag.Substring(0, 8)) & " 23:59:59')) " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists every terminal of the store with its device and port settings; QTD_VIAS_CUPOM defaults
    ''' to 0 when NULL. On an exception it returns String.Empty, like the other overload.
    ''' </summary>
    Public Shared Function BuscaTerminal(ByVal sLoja As String) As String

        Dim sSQL As String

        Try

            sSQL = " SELECT COD_TERMINAL," & vbCrLf &
                   "    COD_LOJA," & vbCrLf &
                   "    DSC_TERMINAL," & vbCrLf &
                   "    FLG_TIPO_TERMINAL," & vbCrLf &
                   "    FLG_IDENTIFICACAO," & vbCrLf &
                   "    FLG_REDUCAO," & vbCrLf &
                   "    COD_BALANCA," & vbCrLf &
                   "    COD_TIPO_PORTAB," & vbCrLf &
                   "    IDE_PORTA_BALANCA," & vbCrLf &
                   "    COD_GAVETA," & vbCrLf &
                   "    COD_TIPO_PORTAG," & vbCrLf &
                   "    IDE_PORTA_GAVETA," & vbCrLf &
                   "    COD_IMPRESSORA_CHEQUE," & vbCrLf &
                   "    COD_TIPO_PORTAC," & vbCrLf &
                   "    IDE_PORTA_CHEQUE," & vbCrLf &
                   "    COD_IMPRESSORA_FISCAL," & vbCrLf &
                   "    IDE_PORTA," & vbCrLf &
                   "    COD_TIPO_PORTA," & vbCrLf &
                   "    FLG_ARQUIVO_TEXTO," & vbCrLf &
                   "    NRO_SERIE," & vbCrLf &
                   "    NRO_MODELO," & vbCrLf &
                   "    ISNULL(QTD_VIAS_CUPOM,0) AS QTD_VIAS_CUPOM," & vbCrLf &
                   "    DTA_ULT_ALTERACAO" & vbCrLf &
                   " FROM TB_TERMINAL (NOLOCK) " & vbCrLf &
                   "    WHERE COD_LOJA='" & EscapaTexto(sLoja) & "'"

        Catch ex As Exception

            sSQL = String.Empty

        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Selects the same column list as the single-argument overload but narrows it to one terminal
    ''' code, so both overloads must be changed together if a reader depends on the columns.
    ''' </summary>
    Public Shared Function BuscaTerminal(ByVal sLoja As String, ByVal sCodTerminal As String) As String


        Dim sSQL As String

        Try

            sSQL = " SELECT " & vbCrLf & _
                     " COD_TERMINAL," & vbCrLf & _
                     " COD_LOJA," & vbCrLf & _
                     " DSC_TERMINAL," & vbCrLf & _
                     " FLG_TIPO_TERMINAL," & vbCrLf & _
                     " FLG_IDENTIFICACAO," & vbCrLf & _
                     " FLG_REDUCAO," & vbCrLf & _
                     " COD_BALANCA," & vbCrLf & _
                     " COD_TIPO_PORTAB," & vbCrLf & _
                     " IDE_PORTA_BALANCA," & vbCrLf & _
                     " COD_GAVETA," & vbCrLf & _
                     " COD_TIPO_PORTAG," & vbCrLf & _
                     " IDE_PORTA_GAVETA," & vbCrLf & _
                     " COD_IMPRESSORA_CHEQUE," & vbCrLf & _
                     " COD_TIPO_PORTAC," & vbCrLf & _
                     " IDE_PORTA_CHEQUE," & vbCrLf & _
                     " COD_IMPRESSORA_FISCAL," & vbCrLf & _
                     " IDE_PORTA," & vbCrLf & _
                     " COD_TIPO_PORTA," & vbCrLf & _
                     " FLG_ARQUIVO_TEXTO," & vbCrLf & _
                     " NRO_SERIE," & vbCrLf & _
                     " NRO_MODELO," & vbCrLf & _
                     " ISNULL(QTD_VIAS_CUPOM,0) AS QTD_VIAS_CUPOM," & vbCrLf & _
                     " DTA_ULT_ALTERACAO" & vbCrLf & _
                     " FROM TB_TERMINAL (NOLOCK)" & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " COD_LOJA='" & EscapaTexto(sLoja) & "' AND " & vbCrLf & _
                     " COD_TERMINAL='" & EscapaTexto(sCodTerminal) & "'"

        Catch ex As Exception

            sSQL = String.Empty

        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Returns the store's financial titles dated or paid on the database server's current day.
    ''' Numeric value columns are defaulted to 0.
    ''' </summary>
    Public Shared Function BuscaTitulo(ByVal scodloja As String) As String

        Dim sSQL As String


        sSQL = " SELECT " & vbCrLf & _
                            " NRO_TITULO_FINANCEIRO, " & vbCrLf & _
                            " COD_RELACIONADO, " & vbCrLf & _
                            " COD_LOJA, " & vbCrLf & _
                            " DTA_TITULO_FINANCEIRO, " & vbCrLf & _
                            " DTA_VENCIMENTO, " & vbCrLf & _
                            " DTA_PAGAMENTO, " & vbCrLf & _
                            " STS_TITULO_FINANCEIRO, " & vbCrLf & _
                            " COD_CAIXA, " & vbCrLf & _
                            " DSC_OBSERVACAO, " & vbCrLf & _
                            " ISNULL(VLR_PAGAMENTO,0) AS VLR_PAGAMENTO, " & vbCrLf & _
                            " ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO, " & vbCrLf & _
                            " COD_PLANO_CONTAS, " & vbCrLf & _
                            " NRO_TITULO_GERADO, " & vbCrLf & _
                            " ISNULL(VLR_TITULO,0) AS VLR_TITULO, " & vbCrLf & _
                            " ISNULL(VLR_JUROS,0) AS VLR_JUROS, " & vbCrLf & _
                            " ISNULL(VLR_ACRESCIMO,0) AS VLR_ACRESCIMO, " & vbCrLf & _
                            " ISNULL(VLR_ENCARGOS,0) AS VLR_ENCARGOS, " & vbCrLf & _
                            " COD_ESTADO_TITULO, " & vbCrLf & _
                            " NRO_TITULO_BANCARIO, " & vbCrLf & _
                            " NRO_PEDIDO, " & vbCrLf & _
                            " ISNULL(VLR_PEDIDO,0) AS VLR_PEDIDO, " & vbCrLf & _
                            " FLG_DATA_FIXA, " & vbCrLf & _
                            " DTA_PAGAMENTO_ANTERIOR, " & vbCrLf & _
                            " DTA_EMISSAO, " & vbCrLf & _
                            " NRO_CGCPF, " & vbCrLf & _
                            " COD_BANCO, " & vbCrLf & _
                            " NRO_DOCUMENTO_PAGO, " & vbCrLf & _
                            " NRO_PARCELA, " & vbCrLf & _
                            " NRO_PARCELA_ATUAL, " & vbCrLf & _
                            " NRO_PERIODO, " & vbCrLf & _
                            " FLG_CTA, " & vbCrLf & _
                            " FLG_SERVICO, " & vbCrLf & _
                            " COD_SALDO, " & vbCrLf & _
                            " COD_BAIXA, " & vbCrLf & _
                            " NRO_PAGAMENTO, " & vbCrLf & _
                            " DTA_HRA_MOVIMENTACAO, " & vbCrLf & _
                            " IDE_SEQFIS, " & vbCrLf & _
                            " FLG_TITULO_FINANCEIRO, " & vbCrLf & _
                            " NRO_AGENCIA, " & vbCrLf & _
                            " NRO_CHEQUE, " & vbCrLf & _
                            " NRO_CONTA, " & vbCrLf & _
                            " NRO_AUTORIZACAO, " & vbCrLf & _
                            " NRO_PRACA, " & vbCrLf & _
                            " COD_TIPO_DOCUMENTO, " & vbCrLf & _
                            " NRO_DOCUMENTO, " & vbCrLf & _
                            " DDD_TELEFONE, " & vbCrLf & _
                            " NRO_TELEFONE, " & vbCrLf & _
                            " DSC_CARTAO, " & vbCrLf & _
                            " NRO_CONTROLE, " & vbCrLf & _
                            " COD_MOTIVO_ESTORNO, " & vbCrLf & _
                            " FLG_PAGAMENTO " & vbCrLf & _
                            " FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbCrLf & _
                            " WHERE " & vbCrLf & _
                            " COD_LOJA = '" & EscapaTexto(scodloja) & "' AND " & vbCrLf & _
                            " (CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,112) = CONVERT(VARCHAR,GETDATE(),112) OR " & vbCrLf & _
                            " CONVERT(VARCHAR,DTA_PAGAMENTO,112) = CONVERT(VARCHAR,GETDATE(),112)) " & vbCrLf


        Return sSQL

    End Function

    ''' <summary>
    ''' Yields at most one row holding the day of the store's most recent sale movement
    ''' (FLG_MOVIMENTACAO = 'V') as yyyymmdd text. A store without sales gives an empty result set,
    ''' not a NULL row.
    ''' </summary>
    Public Shared Function BuscaUltVenda(sCodLoja As String) As String

        Dim sSQL As String

        Try

            sSQL = " SELECT TOP 1 CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AS DTA_MOVIMENTACAO " & vbCrLf &
                   "    FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf &
                   " WHERE COD_LOJA='" & EscapaTexto(sCodLoja) & "' AND FLG_MOVIMENTACAO='V'" & vbCrLf &
                   " ORDER BY DTA_MOVIMENTACAO  DESC" & vbCrLf

        Catch ex As Exception

            sSQL = String.Empty

        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists the store's sales with number and time, plus DTA_VDA built from styles 112 and 108,
    ''' which yields text such as yyyymmdd hh:mi:ss for the caller to reuse as a later bound.
    ''' </summary>
    Public Shared Function BuscaVda(sCodLOja As String, sDtInicio As String, sDtFinal As String) As String

        Dim sSQL As String

        sSQL = " SELECT " & vbCrLf &
               " COD_LOJA," & vbCrLf &
               " NRO_VENDA, " & vbCrLf &
               " DTA_HRA_VENDA, " & vbCrLf &
               " (CONVERT(VARCHAR,DTA_HRA_VENDA,112) + ' ' +  CONVERT(VARCHAR,DTA_HRA_VENDA,108)) AS DTA_VDA " & vbCrLf &
               " FROM TB_VENDAS (NOLOCK) " & vbCrLf &
               " WHERE " & vbCrLf &
               " COD_LOJA = '" & EscapaTexto(sCodLOja) & "' " & vbCrLf

        ' An empty bound is left out instead of being compared, so passing two empty strings
        ' returns every sale of the store.
        If sDtInicio <> String.Empty Then

            sSQL += " AND DTA_HRA_VENDA >= '" & EscapaTexto(sDtInicio) & "' " & vbCrLf

        End If

        If sDtFinal <> String.Empty Then

            ' Both bounds are inclusive, so a sale at exactly sDtFinal is included.
            sSQL += " AND DTA_HRA_VENDA <= '" & EscapaTexto(sDtFinal) & "' " & vbCrLf

        End If

        ' ORDER BY is appended after the optional filters because it must close the statement, so
        ' any new condition has to be added above this line.
        sSQL += " ORDER BY DTA_HRA_VENDA " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Produces a multi-statement batch: a prefix computes two date variables, then one SELECT
    ''' returns the sales. sNroVenda filters by sale number, sDtVenda and sDtFinal bound the sale
    ''' time, and bCancel widens the window back to recent canceled sales and adds sales changed
    ''' within the date range.
    ''' </summary>
    Public Shared Function BuscaVenda(sNroVenda As String, sDtVenda As String, sCodLoja As String, Optional sDtFinal As String = "", Optional bCancel As Boolean = False) As String

        Dim sSQL As String
        ' The text arguments are passed through EscapaTexto once and reassigned, so every later
        ' splice uses these values directly and must not call EscapaTexto on them again.
        sCodLoja = EscapaTexto(sCodLoja)
        sDtVenda = EscapaTexto(sDtVenda)
        sDtFinal = EscapaTexto(sDtFinal)
        ' @DTVDA receives the newest sale time, as yyyymmdd hh:mi:ss text, among canceled
        ' (STS_VENDA = 'C') sales whose item rows changed at or after sDtVenda. @DTVDAI receives
        ' the same value regardless of status. The WHERE tests I.DTA_ULT_ALTERACAO, so only sales
        ' with at least one matching item row count despite the LEFT JOIN.
        sSQL = "DECLARE @DTVDA VARCHAR(20), @DTVDAI VARCHAR(20)" & vbCrLf & vbCrLf &
               " SELECT  @DTVDA = (SELECT TOP 1 CONVERT(VARCHAR,DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,DTA_HRA_VENDA,108) " & vbCrLf &
               "					                                                                          FROM TB_VENDAS V (NOLOCK)" & vbCrLf &
               "					                                                                          LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbCrLf &
               "					                                                                          I.COD_LOJA = V.COD_LOJA AND" & vbCrLf &
               "					                                                                          I.NRO_MOVIMENTACAO = V.NRO_VENDA AND" & vbCrLf &
               "					                                                                          I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA" & vbCrLf &
               "					                                                                          WHERE" & vbCrLf &
               "					                                                                          V.STS_VENDA = 'C'  AND" & vbCrLf &
               "					                                                                          V.COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf &
               "					                                                                          I.DTA_ULT_ALTERACAO >= '" & sDtVenda & "'" & vbCrLf &
               "					                                                                          ORDER BY DTA_HRA_VENDA DESC) " & vbCrLf &
               " SELECT  @DTVDAI = (SELECT TOP 1 CONVERT(VARCHAR,DTA_HRA_VENDA,112) + ' ' + CONVERT(VARCHAR,DTA_HRA_VENDA,108) " & vbCrLf &
               "					                                                                          FROM TB_VENDAS V (NOLOCK)" & vbCrLf &
               "					                                                                          LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbCrLf &
               "					                                                                          I.COD_LOJA = V.COD_LOJA AND" & vbCrLf &
               "					                                                                          I.NRO_MOVIMENTACAO = V.NRO_VENDA AND" & vbCrLf &
               "					                                                                          I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA" & vbCrLf &
               "					                                                                          WHERE" & vbCrLf &
               "					                                                                          V.COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf &
               "					                                                                          I.DTA_ULT_ALTERACAO >= '" & sDtVenda & "'" & vbCrLf &
               "					                                                                          ORDER BY DTA_HRA_VENDA DESC) " & vbCrLf &
               " IF (@DTVDA = '' OR @DTVDA IS NULL)" & vbCrLf &
               " BEGIN" & vbCrLf &
               " SELECT @DTVDA = '" & sDtVenda & "'" & vbCrLf &
               " END " & vbCrLf &
               " ELSE IF(CONVERT(DATETIME,@DTVDA) > CONVERT(DATETIME,'" & sDtVenda & "'))" & vbCrLf &
               " BEGIN" & vbCrLf &
               " SELECT @DTVDA = '" & sDtVenda & "'" & vbCrLf &
               " End " & vbCrLf

        ' The TB_CFEC row is LEFT OUTER JOINed on store, sale time and sale number, so KEY_ACESSO,
        ' NRO_FABRICACAO and NRO_CONTROLE are NULL for sales without one. The WHERE opens a
        ' parenthesis at the store filter that the appended conditions share until it is closed
        ' below.
        sSQL += " Select " & vbCrLf &
                " V.NRO_VENDA, " & vbCrLf &
                " V.DTA_HRA_VENDA, " & vbCrLf &
                " V.COD_LOJA, " & vbCrLf &
                " V.STS_VENDA, " & vbCrLf &
                " V.COD_CAIXA, " & vbCrLf &
                " V.FLG_COMISSAO, " & vbCrLf &
                " ISNULL(V.COO, '0') AS COO, " & vbCrLf &
                " ISNULL(V.CCF, '0') AS CCF, " & vbCrLf &
                " V.PER_FATURA, " & vbCrLf &
                " V.PER_DSC_CAIXA, " & vbCrLf &
                " V.VLR_VENDA, " & vbCrLf &
                " V.FLG_NOTA, " & vbCrLf &
                " V.FLG_TIPO, " & vbCrLf &
                " ISNULL(V.VLR_TROCA, 0) AS VLR_TROCA, " & vbCrLf &
                " V.STS_DEVOLUCAO, " & vbCrLf &
                " V.COD_ENTREGADOR, " & vbCrLf &
                " V.DTA_LIBERADO, " & vbCrLf &
                " V.DTA_RECEBIDO, " & vbCrLf &
                " ISNULL(V.VLR_TROCO, 0) AS VLR_TROCO, " & vbCrLf &
                " V.COD_TERMINAL, " & vbCrLf &
                " V.IDE_NOTA, " & vbCrLf &
                " V.NRO_ORCAMENTO, " & vbCrLf &
                " V.DTA_ORCAMENTO, " & vbCrLf &
                " V.COD_USUARIO_LIBERADO, " & vbCrLf &
                " V.COD_USUARIO_RECEBIDO, " & vbCrLf &
                " ISNULL(V.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf &
                " ISNULL(V.VLR_SERVICO,0) AS VLR_SERVICO, " & vbCrLf &
                " ISNULL(V.PER_SERVICO,0) AS PER_SERVICO, " & vbCrLf &
                " ISNULL(V.NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO, " & vbCrLf &
                " ISNULL(V.NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA, " & vbCrLf &
                " V.COD_TIPO_FRETE, " & vbCrLf &
                " V.FLG_TIPO_SERVICO, " & vbCrLf &
                " C.KEY_ACESSO, " & vbCrLf &
                " C.NRO_FABRICACAO, " & vbCrLf &
                " C.NRO_CONTROLE, " & vbCrLf &
                " ISNULL(V.VLR_IMPOSTO,0) AS VLR_IMPOSTO " & vbCrLf &
                " FROM TB_VENDAS V (NOLOCK)  LEFT OUTER JOIN TB_CFEC C (NOLOCK) On " & vbCrLf &
                " C.COD_LOJA = V.COD_LOJA And " & vbCrLf &
                " C.DTA_HRA_VENDA = V.DTA_HRA_VENDA And " & vbCrLf &
                " C.NRO_VENDA = V.NRO_VENDA " & vbCrLf &
                " WHERE " & vbCrLf &
                " (V.COD_LOJA = '" & sCodLoja & "' "

        If sNroVenda <> String.Empty Then

            If sSQL.IndexOf("WHERE") >= 0 Then
                sSQL += " AND "
            Else
                sSQL += " WHERE "
            End If
            ' Convert.ToInt32 throws FormatException for non-numeric input and OverflowException
            ' past Int32 range, and no Try here catches them. The number is compared with
            ' NRO_VENDA converted to BIGINT, so the match is numeric: "00042" becomes 42 and
            ' matches stored numbers 42 and above.
            sSQL += " CONVERT(BIGINT,V.NRO_VENDA) >= '" & Convert.ToInt32(sNroVenda) & "' " & vbCrLf

        End If

        If sDtVenda <> String.Empty Then

            If sSQL.IndexOf("WHERE") >= 0 Then
                sSQL += " AND "
            Else
                sSQL += " WHERE "
            End If

            ' With bCancel the lower bound is the variable computed in the prefix, which can lie
            ' before sDtVenda, so recent canceled sales are fetched again; otherwise sDtVenda
            ' itself is the bound. In both cases a sale at or after @DTVDAI also qualifies.
            If bCancel Then sSQL += " (V.DTA_HRA_VENDA >= @dtVda OR V.DTA_HRA_VENDA >= @DTVDAI) " & vbCrLf Else sSQL += "  (V.DTA_HRA_VENDA >= '" & sDtVenda & "' OR V.DTA_HRA_VENDA >= @DTVDAI) " & vbCrLf
        Else

            ' Without a start date, the sales are limited to the server's current day, compared as
            ' yyyymmdd text.
            sSQL += " AND  CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = CONVERT(VARCHAR,GETDATE(),112) "

        End If

        If sDtFinal <> String.Empty Then

            If sSQL.IndexOf("WHERE") >= 0 Then
                sSQL += " AND "
            Else
                sSQL += " WHERE "
            End If

            ' The upper bound is inclusive and applies only to DTA_HRA_VENDA inside the grouped
            ' condition.
            sSQL += "  (V.DTA_HRA_VENDA <= '" & sDtFinal & "') " & vbCrLf

        End If

        ' Closes the group opened at the store filter, so every number and date condition above is
        ' ANDed with the store code before the optional OR branch is added.
        sSQL += ")" & vbCrLf

        ' With bCancel and a start date, this OR branch also returns the store's sales whose own
        ' DTA_ULT_ALTERACAO falls from sDtVenda up to sDtFinal when given. Such sales come back
        ' even if sold earlier or below the sale-number filter.
        If bCancel AndAlso sDtVenda <> String.Empty Then

            sSQL += " OR ( V.COD_LOJA = '" & sCodLoja & "' AND V.DTA_ULT_ALTERACAO >= '" & sDtVenda & "' "
            If sDtFinal <> String.Empty Then
                sSQL += " AND V.DTA_ULT_ALTERACAO <= '" & sDtFinal & "'"
            End If
            sSQL += ")" & vbCrLf
        End If

        ' Sorting by sale time comes last, after the OR branch, so the whole result is ordered
        ' oldest first.
        sSQL += " ORDER BY V.DTA_HRA_VENDA "


        ' The variable assignments and IF blocks produce no result sets, so the final SELECT is
        ' the only one the caller reads. The text must be executed as a single batch for the
        ' DECLAREd variables to remain in scope.
        Return sSQL

    End Function

End Class
