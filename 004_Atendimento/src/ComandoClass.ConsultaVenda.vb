' Builds the SQL text used to look up past sales, their exchanged items and kit lines, and to flag
' or cancel those sales. No function here opens a connection or runs anything; each only returns a
' string for the caller to execute. The select builders embed their arguments directly in the
' text, while the two cancellation builders leave named placeholders (@NROVENDA, @DTAHRAVENDA,
' @CODLOJA, @NROORCAMENTO, @DTAORCAMENTO) that the caller must bind before running. Because
' UpdateCancelaVendaC and UpdateCancelaVendaI use the same placeholder names, their output can
' share one command and one set of parameters. Every builder that has a Try returns String.Empty
' if building fails, so callers should treat an empty result as no query.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Atendimento.ConexaoClass

Partial Public Class ComandoClass
    ''' <summary>
    ''' Returns the items of one quote (store, number, date) that carry an exchange number and a
    ''' negative IDE_SEQFIS, joined to product, stock, lot, fiscal-operation, CFOP and promotion
    ''' data. Every join is LEFT OUTER, so an item still appears when a lookup row is absent; the
    ''' ISNULL defaults then give 0 for stock, prices and discounts and 1 for package quantity.
    ''' sDtOrc is compared as text to DTA_ORCAMENTO, so it must be in a form SQL Server can convert
    ''' to that column's type.
    ''' </summary>
    Public Shared Function SelectTroca(ByVal sCodLoja As String, ByVal sNroOrc As String, ByVal sDtOrc As String) As String
        Dim sSql As String
        ' The lot join keeps only the lot row from its latest movement: both correlated subqueries
        ' order TB_LOTE by DTA_MOVIMENTACAO DESC for the same NRO_LOTE and take the first row, so
        ' NRO_MOVIMENTACAO and DTA_MOVIMENTACAO are matched against that newest movement. The
        ' fiscal-operation join is restricted to rows flagged FLG_PRINCIPAL = 'S', and
        ' ISNULL(NRO_TROCA,'') in the filter drops both null and empty exchange numbers.
        sSql = " SELECT " & vbCrLf & _
                " PB.COD_TIPO_PRODUTO, " & vbCrLf & _
                " ITO.COD_PRODUTO, " & vbCrLf & _
                " ITO.DSC_PRODUTO, " & vbCrLf & _
                " PB.COD_UNIDADE, " & vbCrLf & _
                " PB.DSC_TECNICO, " & vbCrLf & _
                " OP.COD_TRIBUTACAO, " & vbCrLf & _
                " ITO.STS_ITEM_ORCAMENTO, " & vbCrLf & _
                " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
                " ISNULL(PE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf & _
                " ISNULL(PE.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf & _
                " ISNULL(PE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf & _
                " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                " ITO.QTD_PEDIDO, " & vbCrLf & _
                " ITO.COD_PROMOCAO, " & vbCrLf & _
                " PRO.FLAG_TABELA, " & vbCrLf & _
                " ITO.IDE_SEQFIS, " & vbCrLf & _
                " ISNULL(ITO.PER_DESC_1,0) AS PER_DESC_1, " & vbCrLf & _
                " ISNULL(ITO.PER_DESC_2,0) AS PER_DESC_2, " & vbCrLf & _
                " ISNULL(ITO.PER_DESC_3,0) AS PER_DESC_3, " & vbCrLf & _
                " ISNULL(ITO.VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf & _
                " ISNULL(ITO.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf & _
                " ISNULL(ITO.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf & _
                " ISNULL(ITO.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf & _
                " ITO.COD_VENDEDOR, " & vbCrLf & _
                " ITO.COD_ADMINISTRADOR, " & vbCrLf & _
                " ISNULL(ITO.VLR_REEMBOLSO,0) AS VLR_REEMBOLSO, " & vbCrLf & _
                " CF.COD_CFOP, " & vbCrLf & _
                " CF.DSC_CFOP, " & vbCrLf & _
                " ISNULL(OP.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
                " ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
                " OP.COD_SITUACAO, " & vbCrLf & _
                " ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO , " & vbCrLf & _
                " C.DSC_CLASSIFICACAO, " & vbCrLf & _
                " PE.FLAG_KIT, " & vbCrLf & _
                " PE.FLAG_MAXIMO, " & vbCrLf & _
                " ISNULL(PE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & vbCrLf & _
                " ISNULL(PE.PORCENTO_DESCONTO,0) PORCENTO_DESCONTO, " & vbCrLf & _
                " PB.COD_LINHA_PRODUTO, " & vbCrLf & _
                " PE.CURVA_ABCQ, " & vbCrLf & _
                " PE.CURVA_ABCV, " & vbCrLf & _
                " PE.CURVA_RANKQ, " & vbCrLf & _
                " PE.CURVA_RANKV, " & vbCrLf & _
                " PE.COD_ENDERECO_PRODUTO, " & vbCrLf & _
                " ISNULL(PE.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf & _
                " ITO.NRO_TROCA, " & vbCrLf & _
                " ITO.NRO_LOTE, " & vbCrLf & _
                " L.DTA_VENCIMENTO, " & vbCrLf & _
                " L.DTA_FABRICACAO " & vbCrLf & _
                " FROM TB_ITENS_ORCAMENTO ITO  " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf & _
                " PB.COD_PRODUTO = ITO.COD_PRODUTO " & vbCrLf & _
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf & _
                " PE.COD_PRODUTO = ITO.COD_PRODUTO AND " & vbCrLf & _
                " PE.COD_LOJA = ITO.COD_LOJA " & vbCrLf & _
                " LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbCrLf & _
                " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf & _
                " LEFT OUTER JOIN TB_LOTE L ON " & vbCrLf & _
                " L.NRO_LOTE = ITO.NRO_LOTE AND " & vbCrLf & _
                " L.COD_LOJA = ITO.COD_LOJA AND " & vbCrLf & _
                " L.DTA_VENCIMENTO = ITO.DTA_VENCIMENTO AND " & vbCrLf & _
                " L.DTA_FABRICACAO = ITO.DTA_FABRICACAO AND " & vbCrLf & _
                " L.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE WHERE NRO_LOTE = ITO.NRO_LOTE ORDER BY DTA_MOVIMENTACAO DESC ) AND " & vbCrLf & _
                " L.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE WHERE NRO_LOTE = ITO.NRO_LOTE ORDER BY DTA_MOVIMENTACAO DESC ) " & vbCrLf & _
                " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf & _
                " OP.COD_LOJA = ITO.COD_LOJA AND " & vbCrLf & _
                " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbCrLf & _
                " OP.FLG_PRINCIPAL = 'S' " & vbCrLf & _
                " LEFT OUTER JOIN TB_CFOP CF ON " & vbCrLf & _
                " CF.IDE_CFOP = OP.IDE_CFOP " & vbCrLf & _
                " LEFT OUTER JOIN TB_PROMOCAO PRO ON " & vbCrLf & _
                " PRO.COD_PROMOCAO = ITO.COD_PROMOCAO " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " ITO.IDE_SEQFIS < 0 AND " & vbCrLf & _
                " ISNULL(ITO.NRO_TROCA,'') <> '' AND " & vbCrLf & _
                " ITO.NRO_ORCAMENTO = '" & sNroOrc & "' AND " & vbCrLf & _
                " ITO.DTA_ORCAMENTO = '" & sDtOrc & "' AND " & vbCrLf & _
                " ITO.COD_LOJA = '" & sCodLoja & "' " & vbCrLf & _
                " ORDER BY ITO.IDE_SEQFIS " & vbCrLf
        ' Rows come back ordered by IDE_SEQFIS ascending, so with negative sequences the most
        ' negative value comes first.
        Return sSql
    End Function

    ''' <summary>
    ''' Builds a query for the single most relevant sale of a store, with its quote, customer,
    ''' consumer, attendant, invoice, fiscal coupon (TB_CFEC), PBM and freight data, plus the first
    ''' payment method found for it ('0' when none). bData arrives as a String and is converted to
    ''' Boolean by the If test; the default "True" applies the date filter. bNotEcf chooses the
    ''' ordering, which decides which row TOP 1 keeps.
    ''' </summary>
    Public Shared Function SelectVenda(ByVal sCodLoja As String, bNotEcf As Boolean, ByVal sNroVenda As String, Optional ByVal bData As String = "True", Optional ByVal sDtaHraVenda As String = "") As String
        Dim sSql As String

        ' A bData that cannot convert to Boolean raises inside this Try and ends in the Catch,
        ' yielding an empty string.
        Try
            ' Trimming first makes a whitespace-only timestamp count as absent in the test below.
            sDtaHraVenda = Trim(sDtaHraVenda)

            ' TB_DADOS_VENDAS is joined only on its FLG_DADOS_VENDAS = 'I' row, and the consumer
            ' join needs both the customer and consumer codes to match. Quote and PBM data are
            ' linked through the sale's NRO_ORCAMENTO and DTA_ORCAMENTO, the fiscal coupon through
            ' sale number and exact sale timestamp.
            sSql = " SELECT TOP 1 " & vbCrLf & _
               " V.COD_TERMINAL, " & vbCrLf & _
               " V.COO,  V.CCF, " & vbCrLf & _
               " F.NRO_CONTROLE, " & vbCrLf & _
               " F.KEY_ACESSO, " & vbCrLf & _
               " F.NRO_PROTOCOLO, " & vbCrLf & _
               " F.NRO_MODELO, " & vbCrLf & _
               " F.NRO_SERIE, " & vbCrLf & _
               " F.NRO_CNPJ, " & vbCrLf & _
               " O.STS_ORCAMENTO, " & vbCrLf & _
               " O.NRO_ORCAMENTO, " & vbCrLf & _
               " DV.COD_CLIENTE,  " & vbCrLf & _
               " C.NOME_FANTASIA, " & vbCrLf & _
               " (DV.COD_CONSUMIDOR) AS COD_CONSUMIDOR, " & vbCrLf & _
               " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbCrLf & _
               " US.DSC_USUARIO_SISTEMA, " & vbCrLf & _
               " O.DTA_ORCAMENTO, " & vbCrLf & _
               " CONVERT(CHAR(8),O.DTA_ORCAMENTO, 114) AS HORAS," & vbCrLf & _
               " CONVERT(DECIMAL(10,2), ISNULL(V.VLR_VENDA,0)) AS VLR_VENDA, " & vbCrLf & _
               " V.NRO_VENDA," & vbCrLf & _
               " V.COD_CAIXA," & vbCrLf & _
               " V.COD_LOJA," & vbCrLf & _
               " ISNULL(V.VLR_VENDA,0) AS VLR_VENDA, " & vbCrLf & _
               " O.COD_TIPO_DESCONTO," & vbCrLf & _
               " O.DSC_OBSERVACAO," & vbCrLf & _
               " O.COD_ENTREGADOR," & vbCrLf & _
               " ISNULL(O.VLR_TROCA,0) AS VLR_TROCA," & vbCrLf & _
               " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf & _
               " V.IDE_NOTA, " & vbCrLf & _
               " N.NRO_NOTA, " & vbCrLf & _
               " N.NRO_SERIE, " & vbCrLf & _
               " N.NRO_MODELO, " & vbCrLf & _
               " O.COD_PBM, " & vbCrLf & _
               " O.NRO_AUTORIZACAO, " & vbCrLf & _
               " O.NRO_CARTAO AS NRO_CARTAO_PBM, " & vbCrLf & _
               " O.DTA_ULT_ALTERACAO, " & vbCrLf & _
               " V.DTA_HRA_VENDA, " & vbCrLf & _
               " CONVERT(VARCHAR,V.DTA_HRA_VENDA, 103) AS DTA_VDA," & vbCrLf & _
               " OP.FLG_FIDELIDADE, " & vbCrLf & _
               " OP.FLG_PROGRAMA, " & vbCrLf & _
               " OP.FLG_SENHA, " & vbCrLf & _
               " OP.COD_CONVENIO, " & vbCrLf & _
               " ISNULL(O.PER_SERVICO,0) AS PER_SERVICO, " & vbCrLf & _
               " ISNULL(O.VLR_SERVICO,0) AS VLR_SERVICO, " & vbCrLf & _
               " ISNULL(O.NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO, " & vbCrLf & _
               " ISNULL(O.NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA, " & vbCrLf & _
               " ISNULL(O.FLG_TIPO_SERVICO,0) AS FLG_TIPO_SERVICO, " & vbCrLf & _
               " ISNULL(O.COD_TIPO_FRETE,0) AS COD_TIPO_FRETE, " & vbCrLf & _
               " ISNULL(TF.DSC_TIPO_FRETE,'') AS DSC_TIPO_FRETE, " & vbCrLf & _
               " ISNULL(O.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf & _
               " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS, " & vbCrLf & _
               " N.KEY_VALIDACAO, " & vbCrLf & _
               " N.KEY_ELETRONICA, " & vbCrLf & _
               " C.FLAG_MILHAGEM AS MILHAGEM_CLIENTE," & vbCrLf & _
               " CP.FLAG_MILHAGEM AS MILHAGEM_CONSUMIDOR, " & vbCrLf & _
               " ISNULL((SELECT TOP 1 COD_MEIO_PAGAMENTO FROM TB_PAGAMENTOS WHERE COD_LOJA = V.COD_LOJA AND NRO_PAGAMENTO = V.NRO_VENDA AND DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA),'0') AS COD_MEIO_PAGAMENTO " & vbCrLf & _
               " FROM TB_VENDAS (NOLOCK) V " & vbCrLf & _
               " LEFT OUTER JOIN TB_DADOS_VENDAS  (NOLOCK) DV ON " & vbCrLf & _
               " DV.NRO_VENDA = V.NRO_VENDA AND" & vbCrLf & _
               " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND" & vbCrLf & _
               " DV.COD_LOJA = V.COD_LOJA AND" & vbCrLf & _
               " DV.FLG_DADOS_VENDAS ='I'" & vbCrLf & _
               " LEFT OUTER JOIN TB_CLIENTE  (NOLOCK) C ON " & vbCrLf & _
               " C.COD_CLIENTE = DV.COD_CLIENTE" & vbCrLf & _
               " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC (NOLOCK) CP ON " & vbCrLf & _
               " CP.COD_CLIENTE = C.COD_CLIENTE AND " & vbCrLf & _
               " CP.COD_CONSUMIDOR = DV.COD_CONSUMIDOR " & vbCrLf & _
               " LEFT OUTER JOIN TB_ORCAMENTOS  (NOLOCK) O ON " & vbCrLf & _
               " O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND" & vbCrLf & _
               " O.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND" & vbCrLf & _
               " O.COD_LOJA = V.COD_LOJA " & vbCrLf & _
               " LEFT OUTER JOIN TB_TIPO_FRETE TF ON " & vbCrLf & _
                " TF.COD_TIPO_FRETE = O.COD_TIPO_FRETE " & vbCrLf & _
               " LEFT OUTER JOIN TB_ORCAMENTO_PBM  (NOLOCK) OP ON " & vbCrLf & _
               " OP.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND" & vbCrLf & _
               " OP.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND" & vbCrLf & _
               " OP.COD_LOJA = V.COD_LOJA " & vbCrLf & _
               " LEFT OUTER JOIN TB_USUARIO_SISTEMA  (NOLOCK) US ON " & vbCrLf & _
               " US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbCrLf & _
               " LEFT OUTER JOIN TB_NOTA  (NOLOCK) N ON " & vbCrLf & _
               " N.COD_LOJA = V.COD_LOJA AND " & vbCrLf & _
               " N.IDE_NOTA = V.IDE_NOTA " & vbCrLf & _
               " LEFT OUTER JOIN TB_CFEC  (NOLOCK) F ON " & vbCrLf & _
               " F.COD_LOJA = V.COD_LOJA AND " & vbCrLf & _
               " F.NRO_VENDA  = V.NRO_VENDA AND " & vbCrLf & _
               " F.DTA_HRA_VENDA   = V.DTA_HRA_VENDA " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " V.COD_LOJA='" & sCodLoja & "' " & vbCrLf
            ' With bData true there are two date modes; with bData false no date condition is
            ' added and the search covers every date of the store.
            If bData Then
                If sDtaHraVenda = "" Then
                    ' CONVERT style 112 gives the current date as yyyymmdd; appending ' 00:00:00'
                    ' makes the bound today's midnight, so only quotes altered today qualify.
                    ' Because the condition is on O, sales with no matching quote are also
                    ' excluded in this mode, since a null alteration date fails the comparison.
                    sSql &= " AND O.DTA_ULT_ALTERACAO>=CONVERT(VARCHAR,GETDATE(), 112) + ' 00:00:00'" & vbCrLf
                Else
                    ' An explicit timestamp must equal DTA_HRA_VENDA exactly; it is embedded as
                    ' given after trimming.
                    sSql += " AND V.DTA_HRA_VENDA = '" & sDtaHraVenda & "' " & vbCrLf
                End If
            End If

            ' A non-empty number matches either the quote number or the sale number, so one input
            ' field can find a sale by either; it passes through EscapaAspas before being
            ' embedded.
            If sNroVenda <> String.Empty Then
                sSql += " AND (O.NRO_ORCAMENTO='" & EscapaAspas(sNroVenda) & "' OR V.NRO_VENDA='" & EscapaAspas(sNroVenda) & "')" & vbCrLf
            End If

            ' TOP 1 keeps the first row of this ordering: the latest-altered quote when bNotEcf is
            ' true, otherwise the highest COO.
            If bNotEcf Then
                sSql += " ORDER BY O.DTA_ULT_ALTERACAO DESC" & vbCrLf
            Else
                sSql += " ORDER BY V.COO DESC" & vbCrLf
            End If

        Catch ex As Exception
            ' Any exception while building leaves an empty string for the caller.
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Same query as SelectVenda with V.STS_VENDA added and every parameter required. It also
    ''' changes ordering: when bNotEcf is true and a timestamp is given, rows are ordered by sale
    ''' timestamp instead of quote alteration date.
    ''' </summary>
    Public Shared Function SelectVendaByVenda(sCodLoja As String, bNotEcf As Boolean, ByVal sNroVenda As String, ByVal bData As String, ByVal sDtaHraVenda As String) As String
        Dim sSql As String = ""

        Try
            sDtaHraVenda = Trim(sDtaHraVenda)

            ' V.STS_VENDA is the one column this select has beyond SelectVenda, letting the caller
            ' see whether the sale already has the 'C' status that UpdateCancelaVendaC sets.
            sSql = " SELECT TOP 1 " & vbCrLf & _
               " V.COD_TERMINAL, " & vbCrLf & _
               " V.COO,  V.CCF, " & vbCrLf & _
               " V.STS_VENDA, " & vbCrLf & _
               " F.NRO_CONTROLE, " & vbCrLf & _
               " F.KEY_ACESSO, " & vbCrLf & _
               " F.NRO_PROTOCOLO, " & vbCrLf & _
               " F.NRO_MODELO, " & vbCrLf & _
               " F.NRO_SERIE, " & vbCrLf & _
               " F.NRO_CNPJ, " & vbCrLf & _
               " O.STS_ORCAMENTO, " & vbCrLf & _
               " O.NRO_ORCAMENTO, " & vbCrLf & _
               " DV.COD_CLIENTE,  " & vbCrLf & _
               " C.NOME_FANTASIA, " & vbCrLf & _
               " (DV.COD_CONSUMIDOR) AS COD_CONSUMIDOR, " & vbCrLf & _
               " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbCrLf & _
               " US.DSC_USUARIO_SISTEMA, " & vbCrLf & _
               " O.DTA_ORCAMENTO, " & vbCrLf & _
               " CONVERT(CHAR(8),O.DTA_ORCAMENTO, 114) AS HORAS," & vbCrLf & _
               " CONVERT(DECIMAL(10,2), ISNULL(V.VLR_VENDA,0)) AS VLR_VENDA, " & vbCrLf & _
               " V.NRO_VENDA," & vbCrLf & _
               " V.COD_CAIXA," & vbCrLf & _
               " V.COD_LOJA," & vbCrLf & _
               " ISNULL(V.VLR_VENDA,0) AS VLR_VENDA, " & vbCrLf & _
               " O.COD_TIPO_DESCONTO," & vbCrLf & _
               " O.DSC_OBSERVACAO," & vbCrLf & _
               " O.COD_ENTREGADOR," & vbCrLf & _
               " ISNULL(O.VLR_TROCA,0) AS VLR_TROCA," & vbCrLf & _
               " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf & _
               " V.IDE_NOTA, " & vbCrLf & _
               " N.NRO_NOTA, " & vbCrLf & _
               " N.NRO_SERIE, " & vbCrLf & _
               " N.NRO_MODELO, " & vbCrLf & _
               " O.COD_PBM, " & vbCrLf & _
               " O.NRO_AUTORIZACAO, " & vbCrLf & _
               " O.NRO_CARTAO AS NRO_CARTAO_PBM, " & vbCrLf & _
               " O.DTA_ULT_ALTERACAO, " & vbCrLf & _
               " V.DTA_HRA_VENDA, " & vbCrLf & _
               " CONVERT(VARCHAR,V.DTA_HRA_VENDA, 103) AS DTA_VDA," & vbCrLf & _
               " OP.FLG_FIDELIDADE, " & vbCrLf & _
               " OP.FLG_PROGRAMA, " & vbCrLf & _
               " OP.FLG_SENHA, " & vbCrLf & _
               " OP.COD_CONVENIO, " & vbCrLf & _
               " ISNULL(O.PER_SERVICO,0) AS PER_SERVICO, " & vbCrLf & _
               " ISNULL(O.VLR_SERVICO,0) AS VLR_SERVICO, " & vbCrLf & _
               " ISNULL(O.NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO, " & vbCrLf & _
               " ISNULL(O.NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA, " & vbCrLf & _
               " ISNULL(O.FLG_TIPO_SERVICO,0) AS FLG_TIPO_SERVICO, " & vbCrLf & _
               " ISNULL(O.COD_TIPO_FRETE,0) AS COD_TIPO_FRETE, " & vbCrLf & _
               " ISNULL(TF.DSC_TIPO_FRETE,'') AS DSC_TIPO_FRETE, " & vbCrLf & _
               " ISNULL(O.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf & _
               " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS, " & vbCrLf & _
               " N.KEY_VALIDACAO, " & vbCrLf & _
               " N.KEY_ELETRONICA, " & vbCrLf & _
               " C.FLAG_MILHAGEM AS MILHAGEM_CLIENTE," & vbCrLf & _
               " CP.FLAG_MILHAGEM AS MILHAGEM_CONSUMIDOR, " & vbCrLf & _
               " ISNULL((SELECT TOP 1 COD_MEIO_PAGAMENTO FROM TB_PAGAMENTOS WHERE COD_LOJA = V.COD_LOJA AND NRO_PAGAMENTO = V.NRO_VENDA AND DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA),'0') AS COD_MEIO_PAGAMENTO " & vbCrLf & _
               " FROM TB_VENDAS (NOLOCK) V " & vbCrLf & _
               " LEFT OUTER JOIN TB_DADOS_VENDAS  (NOLOCK) DV ON " & vbCrLf & _
               " DV.NRO_VENDA = V.NRO_VENDA AND" & vbCrLf & _
               " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND" & vbCrLf & _
               " DV.COD_LOJA = V.COD_LOJA AND" & vbCrLf & _
               " DV.FLG_DADOS_VENDAS ='I'" & vbCrLf & _
               " LEFT OUTER JOIN TB_CLIENTE  (NOLOCK) C ON " & vbCrLf & _
               " C.COD_CLIENTE = DV.COD_CLIENTE" & vbCrLf & _
               " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC (NOLOCK) CP ON " & vbCrLf & _
               " CP.COD_CLIENTE = C.COD_CLIENTE AND " & vbCrLf & _
               " CP.COD_CONSUMIDOR = DV.COD_CONSUMIDOR " & vbCrLf & _
               " LEFT OUTER JOIN TB_ORCAMENTOS  (NOLOCK) O ON " & vbCrLf & _
               " O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND" & vbCrLf & _
               " O.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND" & vbCrLf & _
               " O.COD_LOJA = V.COD_LOJA " & vbCrLf & _
               " LEFT OUTER JOIN TB_TIPO_FRETE TF ON " & vbCrLf & _
                " TF.COD_TIPO_FRETE = O.COD_TIPO_FRETE " & vbCrLf & _
               " LEFT OUTER JOIN TB_ORCAMENTO_PBM  (NOLOCK) OP ON " & vbCrLf & _
               " OP.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND" & vbCrLf & _
               " OP.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND" & vbCrLf & _
               " OP.COD_LOJA = V.COD_LOJA " & vbCrLf & _
               " LEFT OUTER JOIN TB_USUARIO_SISTEMA  (NOLOCK) US ON " & vbCrLf & _
               " US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbCrLf & _
               " LEFT OUTER JOIN TB_NOTA  (NOLOCK) N ON " & vbCrLf & _
               " N.COD_LOJA = V.COD_LOJA AND " & vbCrLf & _
               " N.IDE_NOTA = V.IDE_NOTA " & vbCrLf & _
               " LEFT OUTER JOIN TB_CFEC  (NOLOCK) F ON " & vbCrLf & _
               " F.COD_LOJA = V.COD_LOJA AND " & vbCrLf & _
               " F.NRO_VENDA  = V.NRO_VENDA AND " & vbCrLf & _
               " F.DTA_HRA_VENDA   = V.DTA_HRA_VENDA " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " V.COD_LOJA='" & sCodLoja & "' " & vbCrLf
            ' Example: bData "True" with an empty sDtaHraVenda restricts to quotes altered since
            ' today's midnight; bData "True" with a timestamp restricts to that exact sale time;
            ' bData "False" applies neither.
            If bData Then
                If sDtaHraVenda = "" Then
                    sSql &= " AND O.DTA_ULT_ALTERACAO>=CONVERT(VARCHAR,GETDATE(), 112) + ' 00:00:00'" & vbCrLf
                Else
                    sSql += " AND V.DTA_HRA_VENDA = '" & sDtaHraVenda & "' " & vbCrLf
                End If

            End If

            If sNroVenda <> String.Empty Then
                sSql += " AND (O.NRO_ORCAMENTO='" & EscapaAspas(sNroVenda) & "' OR V.NRO_VENDA='" & EscapaAspas(sNroVenda) & "')" & vbCrLf
            End If

            If bNotEcf Then
                ' With a timestamp the rows are already pinned to one sale time, and this ordering
                ' puts the newest sale first among them; without one the newest quote alteration
                ' wins.
                If sDtaHraVenda <> "" Then
                    sSql += " ORDER BY V.DTA_HRA_VENDA DESC" & vbCrLf
                Else
                    sSql += " ORDER BY O.DTA_ULT_ALTERACAO DESC" & vbCrLf
                End If

            Else
                ' For lookups with bNotEcf false the highest COO is taken regardless of the date
                ' mode.
                sSql += " ORDER BY V.COO DESC" & vbCrLf
            End If

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Builds a light lookup of one store's sales made since today's midnight (the style-112 date
    ''' string converts to the start of today), returning terminal, COO, CCF, value, cashier,
    ''' invoice id and timestamp. Without a number any of today's sales can match and TOP 1 returns
    ''' at most one of them.
    ''' </summary>
    Public Shared Function SelectVendaC(sCodLoja As String, sNroVenda As String) As String
        Dim sSql As String

        Try
            sSql = " SELECT TOP 1 " & vbCrLf & _
               " V.COD_TERMINAL, " & vbCrLf & _
               " V.COO, V.CCF, " & vbCrLf & _
               " CONVERT(DECIMAL(10,2), ISNULL(V.VLR_VENDA,0)) AS VLR_VENDA, " & vbCrLf & _
               " V.NRO_VENDA," & vbCrLf & _
               " V.COD_CAIXA," & vbCrLf & _
               " V.IDE_NOTA, " & vbCrLf & _
               " V.DTA_HRA_VENDA, " & vbCrLf & _
               " CONVERT(VARCHAR,V.DTA_HRA_VENDA, 103) AS DTA_VDA" & vbCrLf & _
               " FROM TB_VENDAS (NOLOCK) V " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " V.COD_LOJA='" & sCodLoja & "' AND " & vbCrLf & _
               " DTA_HRA_VENDA >= CONVERT(VARCHAR,GETDATE(),112) " & vbCrLf

            If sNroVenda <> String.Empty Then
                ' Only the sale number is matched here; unlike SelectVenda, a quote number will
                ' not find the sale.
                sSql += " AND V.NRO_VENDA='" & EscapaAspas(sNroVenda) & "' " & vbCrLf
            End If

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Returns the fiscal coupon fields for one sale identified by number, exact timestamp and
    ''' store; no TOP is used, so every matching TB_CFEC row comes back.
    ''' </summary>
    Public Shared Function SelectVendaCfec(sVda As String, sDtaVda As String, sLoja As String) As String
        Dim sSql As String

        Try
            sSql = "SELECT KEY_ACESSO, NRO_CNPJ, NRO_CONTROLE, NRO_PROTOCOLO, NRO_SERIE, NRO_MODELO FROM TB_CFEC " & vbCrLf & _
                "  WHERE NRO_VENDA ='" & sVda & "' AND" & vbCrLf & _
                "     DTA_HRA_VENDA='" & sDtaVda & "' AND" & vbCrLf & _
                "     COD_LOJA='" & sLoja & "'"
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Lists the sold lines of one sale movement (FLG_MOVIMENTACAO 'V') that have a positive
    ''' ordered quantity and IDE_SEQFIS below 1, with expiry and manufacture dates from the latest
    ''' movement of each product's lot. sDtaVenda is compared to DTA_MOVIMENTACAO, so it must match
    ''' the movement timestamp.
    ''' </summary>
    Public Shared Function SelectVendaKit(sLoja As String, sDtaVenda As String, ByVal sNroVda As String) As String
        Dim sSql As String

        Try
            ' Both lot subqueries filter by product and lot and order by movement date then
            ' movement number, both descending; the second key breaks ties between movements on
            ' the same date. A line whose lot has no TB_LOTE row still appears, with null dates.
            sSql = "SELECT M.COD_PRODUTO, ISNULL(M.QTD_PEDIDO,0) AS QTD_PEDIDO, M.IDE_SEQFIS, M.NRO_LOTE, " & vbCrLf & _
                "  L.DTA_VENCIMENTO, L.DTA_FABRICACAO FROM TB_ITENS_MOVIMENTACAO M " & vbCrLf & _
                "  LEFT OUTER JOIN TB_LOTE L" & vbCrLf & _
                "   ON L.COD_PRODUTO= M.COD_PRODUTO " & vbCrLf & _
                "   AND L.NRO_LOTE = M.NRO_LOTE " & vbCrLf & _
                "   AND L.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE WHERE COD_PRODUTO = M.COD_PRODUTO AND NRO_LOTE = M.NRO_LOTE ORDER BY DTA_MOVIMENTACAO DESC, NRO_MOVIMENTACAO DESC ) " & vbCrLf & _
                "   AND L.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE WHERE COD_PRODUTO = M.COD_PRODUTO AND NRO_LOTE = M.NRO_LOTE ORDER BY DTA_MOVIMENTACAO DESC, NRO_MOVIMENTACAO DESC ) " & vbCrLf & _
                "  WHERE M.NRO_MOVIMENTACAO ='" & sNroVda & "' AND" & vbCrLf & _
                "     M.DTA_MOVIMENTACAO='" & sDtaVenda & "' AND" & vbCrLf & _
                "     M.COD_LOJA='" & sLoja & "' AND" & vbCrLf & _
                "     M.FLG_MOVIMENTACAO='V' AND " & vbCrLf & _
                "     ISNULL(M.QTD_PEDIDO,0)>0 AND M.IDE_SEQFIS <1 "

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    Public Shared Function UpdateAlteraStatusTROCA(sNroVda As String, sCodloja As String, sCodPrd As String, iCount As String) As String
        Dim sSql As String
        ' The suffix makes the T-SQL variable name unique per call, so several of these batches
        ' can be concatenated into one command; a repeated suffix in one batch would declare the
        ' same variable twice.
        Dim sVar As String = "@DTAMOVIMENTACAO" & iCount

        Try
            ' If no line matches the sale, store and product, the assignment sets the variable to
            ' null and the UPDATE below, comparing DTA_MOVIMENTACAO to null, changes no rows.
            sSql = "     DECLARE " & sVar & " AS DATETIME" & vbCrLf & _
                   "     SELECT " & sVar & "=(SELECT TOP 1 DTA_MOVIMENTACAO" & vbCrLf & _
                   "                                FROM TB_ITENS_MOVIMENTACAO " & vbCrLf & _
                   "                                WHERE NRO_MOVIMENTACAO='" & sNroVda & "' AND" & vbCrLf & _
                   "                                   COD_LOJA='" & sCodloja & "' AND" & vbCrLf & _
                   "                                   FLG_MOVIMENTACAO ='V' AND" & vbCrLf & _
                   "                                   COD_PRODUTO='" & sCodPrd & "')"

            ' Restricting by the captured date keeps the update to the one movement found above
            ' rather than every movement that reuses the same number.
            sSql &= "       UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf & _
                "              FLG_TROCA='S', DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                "           WHERE NRO_MOVIMENTACAO='" & sNroVda & "' AND" & vbCrLf & _
                "              DTA_MOVIMENTACAO = " & sVar & " AND" & vbCrLf & _
                "              COD_LOJA='" & sCodloja & "' AND" & vbCrLf & _
                "              FLG_MOVIMENTACAO ='V' AND" & vbCrLf & _
                "              COD_PRODUTO='" & sCodPrd & "' "

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    Public Shared Function UpdateCancelaVendaC() As String
        Dim sSql As String

        Try
            sSql = " UPDATE TB_VENDAS SET " & vbCrLf & _
                " STS_VENDA='C', " & vbCrLf & _
                " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " NRO_VENDA = @NROVENDA AND " & vbCrLf & _
                " DTA_HRA_VENDA = @DTAHRAVENDA AND " & vbCrLf & _
                " COD_LOJA = @CODLOJA" & vbCrLf

            ' This update only changes the status; TB_DADOS_VENDAS gets no DTA_ULT_ALTERACAO
            ' stamp, unlike the sale and quote.
            sSql &= "      UPDATE TB_DADOS_VENDAS SET" & vbCrLf & _
                "              STS_VENDA='C'" & vbCrLf & _
                "           WHERE NRO_VENDA= @NROVENDA" & vbCrLf & _
                "              AND DTA_HRA_VENDA = @DTAHRAVENDA" & vbCrLf & _
                "              AND COD_LOJA = @CODLOJA" & vbCrLf

            sSql &= "      UPDATE TB_ORCAMENTOS SET " & vbCrLf & _
               "              STS_ORCAMENTO ='C'," & vbCrLf & _
               "              DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf & _
               "           WHERE NRO_ORCAMENTO = @NROORCAMENTO" & vbCrLf & _
               "              AND DTA_ORCAMENTO = @DTAORCAMENTO" & vbCrLf & _
               "              AND COD_LOJA = @CODLOJA" & vbCrLf

            ' Payments are linked by NRO_PAGAMENTO equal to the sale number and
            ' DTA_HRA_MOVIMENTACAO equal to the sale timestamp, the same link SelectVenda uses for
            ' COD_MEIO_PAGAMENTO.
            sSql &= "      UPDATE TB_PAGAMENTOS SET " & vbCrLf & _
               "              STS_PAGAMENTO ='C'" & vbCrLf & _
               "           WHERE NRO_PAGAMENTO = @NROVENDA" & vbCrLf & _
               "              AND DTA_HRA_MOVIMENTACAO = @DTAHRAVENDA" & vbCrLf & _
               "              AND COD_LOJA = @CODLOJA " & vbCrLf

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Builds the per-item cancellation for one product line identified by product code and
    ''' IDE_SEQFIS, marking it 'C' both in the sale movement and in the quote items. It relies on
    ''' the same placeholders as UpdateCancelaVendaC, so the caller can append one of these per item
    ''' to the header batch and bind the parameters once.
    ''' </summary>
    Public Shared Function UpdateCancelaVendaI(ByVal sCodPrd As String, sIdeSeq As String) As String
        Dim sSql As String

        Try
            ' Only sale movements (FLG_MOVIMENTACAO 'V') are cancelled; DTA_MOVIMENTACAO is
            ' compared to @DTAHRAVENDA, so the movement timestamp must equal the sale timestamp.
            sSql = "       UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf & _
              "              STS_ITEM_MOVIMENTACAO='C'," & vbCrLf & _
              "              DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf & _
              "           WHERE NRO_MOVIMENTACAO = @NROVENDA" & vbCrLf & _
              "              AND DTA_MOVIMENTACAO = @DTAHRAVENDA " & vbCrLf & _
              "              AND COD_LOJA = @CODLOJA" & vbCrLf & _
              "              AND COD_PRODUTO='" & sCodPrd & "'" & vbCrLf & _
              "              AND IDE_SEQFIS='" & sIdeSeq & "' AND FLG_MOVIMENTACAO='V'" & vbCrLf

            ' The quote item update has no movement-type filter; it matches by quote key, product
            ' and IDE_SEQFIS alone.
            sSql &= "      UPDATE TB_ITENS_ORCAMENTO SET" & vbCrLf & _
            "              STS_ITEM_ORCAMENTO='C'," & vbCrLf & _
            "              DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf & _
            "           WHERE NRO_ORCAMENTO = @NROORCAMENTO" & vbCrLf & _
            "              AND DTA_ORCAMENTO = @DTAORCAMENTO " & vbCrLf & _
            "              AND COD_LOJA = @CODLOJA" & vbCrLf & _
            "              AND COD_PRODUTO='" & sCodPrd & "'" & vbCrLf & _
            "              AND IDE_SEQFIS='" & sIdeSeq & "' " & vbCrLf

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

End Class
