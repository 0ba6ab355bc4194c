' Builds SQL command text, as plain strings, for order cards (TB_CARTAO_ORCAMENTO) and the budgets
' tied to them, for sale items that can still be exchanged, for a budget's item list with customer
' and delivery data, and for a budget's auxiliary installment rows. No method here opens a
' connection or runs a query; the caller executes the returned text. Caller values are placed
' inside quoted SQL literals after EscapaAspas doubles their quotes, except in LimpaComanda, whose
' values go in as named parameters. SelectTroca and SelectComanda also read iCasasVlr, iCasasQtd
' and sCodLoja, which are not parameters of those methods. On cards, the methods here only create,
' read, unlink and delete; none of them sets NRO_ORCAMENTO on a card.
Imports System.Data.SqlClient
Imports Auxiliares.Validacao
Imports Auxiliares.ComandosBanco
Imports Almevik.ProPublicas
Imports Almevik.Mensagem
Imports Almevik.Utilitarios
Imports Conexao.ConexaoBanco
Imports Quitacao

Partial Public Class ComandoClass
    ''' <summary>
    ''' Returns every auxiliary installment row for one budget, found by store, number and date
    ''' together. Missing counts default to 1 installment and missing amounts to 0, so callers can
    ''' convert the values without checking for DBNull. Every row carries the constant
    ''' COD_MEIO_PAGAMENTO '11' from the select list. NOLOCK reads without shared locks, so the rows
    ''' may include uncommitted changes from other sessions. The date is compared as a string
    ''' literal, so it must be in a format the server can convert.
    ''' </summary>
    Public Shared Function SelectPagtoCrediarioAuxiliar(sNRO_ORCAMENTO As String, sCOD_LOJA As String, sDTA_ORCAMENTO As String) As String
        Dim sCmd As String
        sCmd = "" & _
        " SELECT " & vbCrLf & _
        "       COD_LOJA, " & vbCrLf & _
        "       DTA_ORCAMENTO, " & vbCrLf & _
        "       NRO_ORCAMENTO, " & vbCrLf & _
        "       '11' AS COD_MEIO_PAGAMENTO, " & vbCrLf & _
        "       ISNULL(QTD_PARCELAS, 1) AS QTD_PARCELAS, " & vbCrLf & _
        "       IDE_PARCELA, " & vbCrLf & _
        "       DTA_VENCIMENTO, " & vbCrLf & _
        "       ISNULL(VLR_PARCELA, 0) AS VLR_PARCELA, " & vbCrLf & _
        "       ISNULL(VLR_JUROS, 0) AS VLR_JUROS, " & vbCrLf & _
        "       ISNULL(QTD_PERIODO, 0) AS QTD_PERIODO, " & vbCrLf & _
        "       ISNULL(NRO_INICIAL, 0) AS NRO_INICIAL, " & vbCrLf & _
        "       ISNULL(COD_INTEGRACAO, '') AS COD_INTEGRACAO " & vbCrLf & _
        "    FROM " & vbCrLf & _
        "       TB_CREDIARIO_AUXILIAR WITH(NOLOCK) " & vbCrLf & _
        "    WHERE " & vbCrLf & _
        "       NRO_ORCAMENTO = '" & EscapaAspas(sNRO_ORCAMENTO) & "' AND " & vbCrLf & _
        "       COD_LOJA = '" & EscapaAspas(sCOD_LOJA) & "' AND " & vbCrLf & _
        "       DTA_ORCAMENTO = '" & EscapaAspas(sDTA_ORCAMENTO) & "' " & vbCrLf & _
        "    ORDER BY " & vbCrLf & _
        "       COD_LOJA, " & vbCrLf & _
        "       NRO_ORCAMENTO, " & vbCrLf & _
        "       DTA_ORCAMENTO, " & vbCrLf & _
        "       COD_MEIO_PAGAMENTO, " & vbCrLf & _
        "       IDE_PARCELA " & vbCrLf & _
        " " & vbCrLf
        Return sCmd
    End Function

    ''' <summary>
    ''' Lists sold items that can still be exchanged, for the store in sCodLoja, with the product,
    ''' stock, customer and tax data needed to record the return. The empty-string filters are
    ''' optional: each one that is not empty adds one more AND condition. If building the text
    ''' throws, the method returns String.Empty instead, so the caller must treat an empty result as
    ''' a failure.
    ''' </summary>
    Public Shared Function SelectTroca(sDeDta As String, sAteDta As String,
                                       sNroVenda As String, sCodPrd As String,
                                       sCodCli As String)
        Try
            Dim sCmd As Object
            sCmd = "" & _
            " SELECT " & vbCrLf & _
            " IM.COD_LOJA, " & vbCrLf & _
            " IM.DTA_MOVIMENTACAO," & vbCrLf & _
            " CONVERT (VARCHAR, IM.DTA_MOVIMENTACAO, 103) AS DATA, " & vbCrLf & _
            " IM.NRO_MOVIMENTACAO, " & vbCrLf & _
            " DV.COD_CLIENTE," & vbCrLf & _
            " TB_CLIENTE.NOME_FANTASIA,  " & vbCrLf & _
            " TB_CLIENTE.CNPJ_CPF, " & vbCrLf & _
            " TB_CLIENTE.UF," & vbCrLf & _
            " IM.COD_PRODUTO," & vbCrLf & _
            " B.DSC_PRODUTO," & vbCrLf & _
            " ISNULL(B.DSC_TECNICO,B.DSC_PRODUTO) AS DSC_TECNICO," & vbCrLf & _
            " B.COD_TIPO_PRODUTO, " & vbCrLf & _
            " PE.FLAG_KIT,  B.COD_UNIDADE," & vbCrLf & _
            " B.COD_LINHA_PRODUTO,  PE.COD_ENDERECO_PRODUTO, " & vbCrLf & _
            " CONVERT(DECIMAL(10," & iCasasQtd & "), ISNULL(IM.QTD_PEDIDO,0)) AS QTD_PEDIDO, " & vbCrLf & _
            " CONVERT(DECIMAL(10," & iCasasVlr & "), ISNULL(IM.VLR_ITEM,0)) AS VALOR_VENDA, " & vbCrLf & _
            " IM.STS_ITEM_MOVIMENTACAO, " & vbCrLf & _
            " CONVERT(DECIMAL(10," & iCasasVlr & "), ISNULL(IM.VLR_DESC_TOTAL,0)) AS VLR_DESC_TOTAL, " & vbCrLf & _
            " CONVERT(DECIMAL(10," & iCasasVlr & "), ISNULL((IM.VLR_DESC_TOTAL/ " & vbCrLf & _
            "    (CASE WHEN ISNULL(IM.VLR_ITEM,1) = 0 THEN 1 ELSE NULLIF(ISNULL(IM.VLR_ITEM,1) *  " & vbCrLf & _
            "       CONVERT(DECIMAL(10," & iCasasQtd & "), ISNULL(IM.QTD_PEDIDO,0)), 0) END) " & vbCrLf & _
            "    )*100,0)) AS PER_DESC_TOTAL, " & vbCrLf & _
            " CONVERT(DECIMAL(10," & iCasasVlr & "), ISNULL(IM.VLR_LIQUIDO,0)) AS VLR_LIQUIDO, " & vbCrLf & _
            " ISNULL(IM.PER_DESC_1,0) AS PER_DESC_1, " & vbCrLf & _
            " ISNULL(IM.PER_DESC_2,0) AS PER_DESC_2, " & vbCrLf & _
            " ISNULL(IM.PER_DESC_3,0) AS PER_DESC_3, " & vbCrLf & _
            " ISNULL(IM.VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf & _
            " ISNULL(IM.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf & _
            " ISNULL(IM.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf & _
            " IM.IDE_SEQFIS, " & vbCrLf & _
            " IM.COD_VENDEDOR," & vbCrLf & _
            " IM.NRO_LOTE," & vbCrLf & _
            " TB_CFOP.COD_CFOP, " & vbCrLf & _
            " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf & _
            " DV.COD_CONSUMIDOR," & vbCrLf & _
            " OP.COD_ORIGEM, " & vbCrLf & _
            " OP.COD_MVA, " & vbCrLf & _
            " OP.COD_PIS, " & vbCrLf & _
            " OP.FLG_PIS, " & vbCrLf & _
            " ISNULL(P.PER_PIS,0) AS PER_PIS, " & vbCrLf & _
            " OP.COD_COFINS, " & vbCrLf & _
            " OP.FLG_COFINS, " & vbCrLf & _
            " ISNULL(C.PER_COFINS,0) AS PER_COFINS, " & vbCrLf & _
            " OP.COD_SITUACAO, " & vbCrLf & _
            " ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf & _
            " OP.COD_TRIBUTACAO, " & vbCrLf & _
            " ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
            " ISNULL(OP.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
            " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
            " ISNULL(PE.QTA_EMBALAGEM ,0) AS QTA_EMBALAGEM, " & vbCrLf & _
            " ISNULL(PE.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf & _
            " ISNULL(PE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf & _
            " ISNULL(PE.FLAG_CONTROLE,'N') AS FLAG_CONTROLE, " & vbCrLf & _
            " PE.CURVA_ABCQ, " & vbCrLf & _
            " PE.CURVA_ABCV, " & vbCrLf & _
            " PE.CURVA_RANKQ, " & vbCrLf & _
            " PE.CURVA_RANKV, " & vbCrLf & _
            " ISNULL(PE.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf & _
            " CASE WHEN ISNULL((SELECT TOP 1 NRO_TROCA FROM TB_ITENS_ORCAMENTO WHERE NRO_ORCAMENTO = V.NRO_ORCAMENTO AND COD_LOJA = V.COD_LOJA AND DTA_ORCAMENTO = V.DTA_ORCAMENTO AND NRO_TROCA IS NOT NULL),'') = '' THEN 'N' ELSE 'S' END FLG_TROCA_FEITA " & vbCrLf & _
            " FROM TB_ITENS_MOVIMENTACAO IM " & vbCrLf & _
            " LEFT OUTER JOIN TB_VENDAS V (NOLOCK) ON " & vbCrLf & _
            " V.NRO_VENDA = IM.NRO_MOVIMENTACAO AND " & vbCrLf & _
            " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO AND " & vbCrLf & _
            " V.COD_LOJA = IM.COD_LOJA " & vbCrLf & _
            " LEFT OUTER JOIN TB_DADOS_VENDAS DV ON " & vbCrLf & _
            " DV.COD_LOJA= IM.COD_LOJA " & vbCrLf & _
            " AND DV.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO " & vbCrLf & _
            " AND DV.FLG_DADOS_VENDAS = 'I' " & vbCrLf & _
            " LEFT OUTER JOIN TB_EMPRESAS " & vbCrLf & _
            "        ON TB_EMPRESAS.COD_LOJA   = IM.COD_LOJA " & vbCrLf & _
            "     LEFT OUTER JOIN TB_CLIENTE " & vbCrLf & _
            vbTab & "      ON TB_CLIENTE.COD_CLIENTE = DV.COD_CLIENTE " & vbCrLf & _
            "     LEFT OUTER JOIN TB_PRODUTO_BASICO B" & vbCrLf & _
            vbTab & "      ON B.COD_PRODUTO  = IM.COD_PRODUTO " & vbCrLf & _
            "     LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE" & vbCrLf & _
            "        ON PE.COD_PRODUTO = B.COD_PRODUTO" & vbCrLf & _
            "        AND PE.COD_LOJA =IM.COD_LOJA" & vbCrLf & _
            "     LEFT OUTER JOIN TB_OPERACAO_FISCAL OP" & vbCrLf & _
            "        ON  OP.COD_CLASSIFICACAO = B.COD_CLASSIFICACAO" & vbCrLf & _
            "        AND OP.COD_LOJA = IM.COD_LOJA " & vbCrLf & _
            "        AND OP.FLG_TIPO_OPERACAO ='D' " & vbCrLf & _
            "        AND OP.FLG_OPERACAO='E' " & vbCrLf & _
            "        AND OP.FLG_CGCPF=(CASE WHEN LEN(TB_CLIENTE.CNPJ_CPF)>11 THEN " & vbCrLf & _
            "        ('S') ELSE " & vbTab & "('N') END)" & vbCrLf & _
            "        AND OP.FLG_ESTADO=(CASE WHEN TB_CLIENTE.UF IS NULL OR  " & vbCrLf & _
            "                             TB_CLIENTE.UF = TB_EMPRESAS.UF THEN  " & vbCrLf & _
            "        ('D') ELSE " & vbTab & "('F') END) " & vbCrLf & _
            "      LEFT OUTER JOIN TB_COFINS C " & vbCrLf & _
            "         ON C.COD_COFINS = OP.COD_COFINS  " & vbCrLf & _
            "         AND C.FLAG_COFINS = OP.FLG_OPERACAO  " & vbCrLf & _
            "      LEFT OUTER JOIN TB_PIS P " & vbCrLf & _
            "         ON P.COD_PIS  = OP.COD_PIS  " & vbCrLf & _
            "         AND P.FLAG_PIS  = OP.FLG_OPERACAO  " & vbCrLf & _
            "     LEFT OUTER JOIN TB_CFOP  " & vbCrLf & _
            "        ON TB_CFOP.IDE_CFOP = OP.IDE_CFOP  " & vbCrLf & _
            "     LEFT OUTER JOIN TB_CLASSIFICACAO  " & vbCrLf & _
            "        ON TB_CLASSIFICACAO.COD_CLASSIFICACAO = OP.COD_CLASSIFICACAO " & vbCrLf
            ' Base filters: only 'V' movements with operation 'S' and item status Q or A, only the
            ' store in sCodLoja, products whose FLAG_CONTROLE is not 'S', items not yet marked as
            ' exchanged, and items with a positive IDE_SEQFIS.
            sCmd &= "" & _
            "  WHERE IM.FLG_MOVIMENTACAO ='V' " & vbCrLf & _
            vbTab & "AND IM.FLG_OPERACAO='S' " & vbCrLf & _
            vbTab & "AND IM.STS_ITEM_MOVIMENTACAO IN ('Q','A') " & vbCrLf & _
            vbTab & "AND IM.COD_LOJA='" & EscapaAspas(sCodLoja) & "'" & vbCrLf & _
            vbTab & "AND ISNULL(PE.FLAG_CONTROLE,'N') <>'S'" & vbCrLf & _
            "  AND ISNULL(IM.FLG_TROCA,'N')<>'S'" & vbCrLf & _
            "  AND IM.IDE_SEQFIS > 0" & vbCrLf

            ' The dates arrive without times. Appending 00:00:00 to the start and 23:59:59 to the
            ' end makes both bounds include whole days.
            If sDeDta <> String.Empty Then
                sCmd &= vbTab & "AND IM.DTA_MOVIMENTACAO >='" & EscapaAspas(sDeDta) & " 00:00:00' " & vbCrLf
            End If
            If sAteDta <> String.Empty Then
                sCmd &= vbTab & "AND IM.DTA_MOVIMENTACAO <='" & EscapaAspas(sAteDta) & " 23:59:59' " & vbCrLf
            End If
            If sNroVenda <> String.Empty Then
                sCmd &= "  AND IM.NRO_MOVIMENTACAO='" & EscapaAspas(sNroVenda) & "'"
            End If
            If sCodPrd <> String.Empty Then
                sCmd &= "  AND IM.COD_PRODUTO='" & EscapaAspas(sCodPrd) & "'"
            End If
            If sCodCli <> String.Empty Then
                sCmd &= "  AND DV.COD_CLIENTE='" & EscapaAspas(sCodCli) & "'"
            End If
            ' ORDER BY is appended with no leading space or newline. It still parses after the
            ' clauses above, because each of them ends in a quote or whitespace.
            sCmd &= "ORDER BY IM.DTA_MOVIMENTACAO "
            Return sCmd
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per budget item with a positive ordered quantity, repeating the store,
    ''' customer, attendant, address and delivery fields on every row, ordered by IDE_SEQFIS. The
    ''' quantity test in WHERE discards the NULL rows of the item outer join, so a budget with no
    ''' such items returns no rows at all. Only the customer address with COD_TIPO_ENDERECO 1 is
    ''' joined. Several such addresses, or several TB_ENTREGAS rows for the budget, would repeat
    ''' each item once per match. Dates come back as dd/mm/yyyy text, or '' when missing.
    ''' </summary>
    Public Shared Function Romaneio(sNroOrc As String, sDtaOrc As String, sCodLoja As String) As String
        Dim sCmd As String
        sCmd = "" & _
        " SELECT" & vbCrLf & _
        " O.NRO_ORCAMENTO," & vbCrLf & _
        " O.DTA_ORCAMENTO," & vbCrLf & _
        " ISNULL(E.DSC_RAZAO_SOCIAL,'') AS DSC_RAZAO_SOCIAL," & vbCrLf & _
        " ISNULL(E.NRO_CNPJ,'') AS NRO_CNPJ," & vbCrLf & _
        " ISNULL(E.NRO_DDD,'') AS DDD_EMPRESA," & vbCrLf & _
        " ISNULL(E.NRO_TELEFONE,'') AS TEL_EMPRESA," & vbCrLf & _
        " O.COD_ATENDENTE," & vbCrLf & _
        " ISNULL(O.VLR_SERVICO, 0) As VLR_SERVICO, " & vbCrLf & _
        " ISNULL(O.VLR_FRETE, 0) As VLR_FRETE, " & vbCrLf & _
        " U.DSC_USUARIO_SISTEMA," & vbCrLf & _
        " ISNULL(O.DSC_OBSERVACAO,' ') AS DSC_OBSERVACAO, " & vbCrLf & _
        " ISNULL(C.NOME_FANTASIA,'') AS NOME_FANTASIA," & vbCrLf & _
        " ISNULL(C.CNPJ_CPF,'') AS CNPJ_CPF," & vbCrLf & _
        " ISNULL(C.NRO_DDD,'') AS NRO_DDD," & vbCrLf & _
        " ISNULL(C.NRO_FONE,'') AS NRO_FONE," & vbCrLf & _
        " ISNULL(C.NRO_CELULAR,'') AS NRO_CELULAR," & vbCrLf & _
        " ISNULL(C.NOME_LOGRADOURO,'') AS NOME_LOGRADOURO," & vbCrLf & _
        " ISNULL(C.NRO_IMOVEL,'') AS NRO_IMOVEL," & vbCrLf & _
        " ISNULL(C.NRO_CEP,'') AS NRO_CEP," & vbCrLf & _
        " ISNULL(C.COMPLEMENTO,'') AS COMPLEMENTO," & vbCrLf & _
        " ISNULL(C.BAIRRO,'') AS BAIRRO," & vbCrLf & _
        " ISNULL(C.MUNICIPIO,'') AS MUNICIPIO," & vbCrLf & _
        " ISNULL(C.UF,'') AS UF," & vbCrLf & _
        " ISNULL(EN.NOME_LOGRADOURO,'') AS END_ENTREGA," & vbCrLf & _
        " ISNULL(EN.NRO_IMOVEL,0) AS NRO_ENTREGA," & vbCrLf & _
        " ISNULL(EN.NRO_CEP,'') CEP_ENTREGA," & vbCrLf & _
        " ISNULL(EN.BAIRRO,'') AS BAI_ENTREGA," & vbCrLf & _
        " ISNULL(EN.MUNICIPIO,'') AS MUN_ENTREGA," & vbCrLf & _
        " ISNULL(EN.COMPL_LOGR,'') AS COMPL_LOGR, " & vbCrLf & _
        " ISNULL(ENT.DSC_REFERENCIA,'') AS DSC_REFERENCIA, " & vbCrLf & _
        " I.COD_PRODUTO," & vbCrLf & _
        " I.DSC_PRODUTO," & vbCrLf & _
        " PB.DSC_TECNICO," & vbCrLf & _
        " ISNULL(PB.COD_UNIDADE,0) AS COD_UNIDADE," & vbCrLf & _
        " ISNULL(PB.QTA_INFO,0) AS QTA_INFO," & vbCrLf & _
        " ISNULL(I.QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf & _
        " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf & _
        " ISNULL(I.NRO_LOTE,'') AS NRO_LOTE," & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR,I.DTA_VENCIMENTO,103),'') AS DTA_VENCIMENTO," & vbCrLf & _
        " ISNULL(CONVERT(VARCHAR,I.DTA_FABRICACAO,103),'') AS DTA_FABRICACAO," & vbCrLf & _
        " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM," & vbCrLf & _
        " ISNULL(I.VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf & _
        " ISNULL(I.VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf & _
        " ISNULL(I.VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf & _
        " ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf & _
        " ISNULL(F.DSC_FANTASIA,'') AS DSC_FANTASIA," & vbCrLf & _
        " ISNULL(PB.DSC_OBSERVACAO,'') AS DSC_OBSERVACAO_CADASTRO " & vbCrLf & _
        " FROM TB_ORCAMENTOS O" & vbCrLf & _
        " LEFT OUTER JOIN TB_CLIENTE C ON" & vbCrLf & _
        " C.COD_CLIENTE = O.COD_CLIENTE " & vbCrLf & _
        " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbCrLf & _
        " E.COD_LOJA = O.COD_LOJA" & vbCrLf & _
        " LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON" & vbCrLf & _
        " U.COD_USUARIO_SISTEMA = O.COD_ATENDENTE" & vbCrLf & _
        " LEFT OUTER JOIN TB_ENDERECOS EN ON" & vbCrLf & _
        " EN.COD_CLIENTE = C.COD_CLIENTE AND" & vbCrLf & _
        " EN.COD_TIPO_ENDERECO = 1" & vbCrLf & _
        " LEFT OUTER JOIN TB_ITENS_ORCAMENTO I ON" & vbCrLf & _
        " I.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND" & vbCrLf & _
        " I.COD_LOJA = O.COD_LOJA AND" & vbCrLf & _
        " I.DTA_ORCAMENTO = O.DTA_ORCAMENTO" & vbCrLf & _
        " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON" & vbCrLf & _
        " PB.COD_PRODUTO = I.COD_PRODUTO " & vbCrLf & _
        " LEFT OUTER JOIN TB_FABRICANTE F ON" & vbCrLf & _
        " F.COD_FABRICANTE = PB.COD_FABRICANTE" & vbCrLf & _
        " LEFT OUTER JOIN TB_ENTREGAS ENT (NOLOCK) ON " & vbCrLf & _
        " ENT.COD_LOJA = O.COD_LOJA AND " & vbCrLf & _
        " ENT.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " & vbCrLf & _
        " ENT.DTA_ORCAMENTO = O.DTA_ORCAMENTO " & vbCrLf & _
        " WHERE" & vbCrLf & _
        " O.NRO_ORCAMENTO = '" & EscapaAspas(sNroOrc) & "' AND" & vbCrLf & _
        " O.DTA_ORCAMENTO = '" & EscapaAspas(sDtaOrc) & "' AND" & vbCrLf & _
        " ISNULL(I.QTD_PEDIDO,0) > 0 AND " & vbCrLf & _
        " O.COD_LOJA = '" & EscapaAspas(sCodLoja) & "'" & vbCrLf & _
        " ORDER BY I.IDE_SEQFIS " & vbCrLf
        Return sCmd
    End Function


    ''' <summary>
    ''' Deletes the card row with this number. A number that matches no row makes the command affect
    ''' nothing.
    ''' </summary>
    Public Shared Function ExcluirComanda(sComanda As String) As String
        Dim sCmd As String
        sCmd = "" & _
        " DELETE TB_CARTAO_ORCAMENTO " & vbCrLf & _
        " WHERE " & vbCrLf & _
        " NRO_CARTAO = '" & EscapaAspas(sComanda) & "'"
        Return sCmd
    End Function

    ''' <summary>
    ''' Registers a new card. Only the number and the current server time are written, so
    ''' NRO_ORCAMENTO and DTA_ORCAMENTO take the column defaults. If building the text throws, the
    ''' method returns String.Empty.
    ''' </summary>
    Public Shared Function InsertComanda(sComanda As String) As String
        Try
            Dim sCmd As String
            sCmd = "" &
            "  INSERT TB_CARTAO_ORCAMENTO" & vbCrLf &
            "(NRO_CARTAO, DTA_ULT_ALTERACAO)" & vbCrLf &
            "  VALUES" & vbCrLf &
            "('" & EscapaAspas(sComanda) & "', GETDATE())"
            Return sCmd
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Detaches the budget from a card and stamps the change time. When sNroCartao is empty, no
    ''' WHERE is appended, so the command clears the link on every card in the table.
    ''' </summary>
    Public Shared Function LiberaCartao(sNroCartao As String) As String
        Dim sCmd As String
        sCmd = "" & _
" UPDATE TB_CARTAO_ORCAMENTO SET " & vbCrLf & _
" NRO_ORCAMENTO = NULL, " & vbCrLf & _
" DTA_ORCAMENTO = NULL, " & vbCrLf & _
" DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf
        If sNroCartao <> String.Empty Then
            sCmd &= "" & _
" WHERE " & vbCrLf & _
" NRO_CARTAO = '" & EscapaAspas(sNroCartao) & "' " & vbCrLf
        End If
        Return sCmd
    End Function

    Public Shared Function LimpaComanda() As String
        Try
            Dim sCmd As String
            sCmd = "" &
            " UPDATE TB_CARTAO_ORCAMENTO SET " & vbCrLf &
            " NRO_ORCAMENTO=NULL, " & vbCrLf &
            " DTA_ORCAMENTO=NULL, " & vbCrLf &
            " DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
            " WHERE " & vbCrLf &
            " NRO_ORCAMENTO=@NROORCAMENTO AND " & vbCrLf &
            " DTA_ORCAMENTO=@DTAORCAMENTO " & vbCrLf
            Return sCmd
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Reads cards with their budget, customer, attendant and freight data, ordered by card number.
    ''' bVCartao True filters only by card number. Otherwise bCheck True lists one card, or all
    ''' cards whose budget status is not Q, U or D. bCheck False lists one card, or all cards
    ''' holding a budget, and when sUser is given it also restricts to that attendant and to
    ''' statuses other than Q, C or D. UPDLOCK takes update locks on the card rows read, which hold
    ''' until the caller's transaction ends.
    ''' </summary>
    Public Shared Function SelectComanda(ByVal sComanda As String, ByVal bCheck As Boolean, ByVal sUser As String, bVCartao As Boolean) As String
        Try
            Dim sCmd As String
            sCmd = "" &
                " SELECT " & vbCrLf &
                " C.NRO_CARTAO, " & vbCrLf &
                " O.NRO_ORCAMENTO, " & vbCrLf &
                " O.DTA_ORCAMENTO, " & vbCrLf &
                " CONVERT(VARCHAR,O.DTA_ORCAMENTO ,103) + ' ' + CONVERT(VARCHAR,O.DTA_ORCAMENTO ,108) AS TEMPO, " & vbCrLf &
                " CONVERT(DECIMAL(10, " & iCasasVlr & "),ISNULL(O.VLR_ORCAMENTO,0)) AS VLR_ORCAMENTO,  " & vbCrLf &
                " CL.COD_CLIENTE, " & vbCrLf &
                " CL.NOME_FANTASIA, " & vbCrLf &
                " O.STS_ORCAMENTO, " & vbCrLf &
                " ISNULL(O.FLG_EXPEDICAO, '') AS FLG_EXPEDICAO, " & vbCrLf &
                " ISNULL(O.FLG_IMPRESSAO, 'N') AS FLG_IMPRESSAO, " & vbCrLf &
                " ISNULL(O.PER_SERVICO,0) AS PER_SERVICO, " & vbCrLf &
                " ISNULL(O.VLR_SERVICO,0) AS VLR_SERVICO, " & vbCrLf &
                " ISNULL(O.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf &
                " ISNULL(O.FLG_TIPO_SERVICO,'') AS FLG_TIPO_SERVICO, " & vbCrLf &
                " ISNULL(O.COD_TIPO_FRETE,'') AS COD_TIPO_FRETE, " & vbCrLf &
                " ISNULL(TF.DSC_TIPO_FRETE,'') AS DSC_TIPO_FRETE, " & vbCrLf &
                " ISNULL(O.NRO_DIAS_PRAZO,'') AS NRO_DIAS_PRAZO, " & vbCrLf &
                " ISNULL(O.NRO_DIAS_ENTREGA,'') AS NRO_DIAS_ENTREGA, " & vbCrLf &
                " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbCrLf &
                " US.DSC_USUARIO_SISTEMA " & vbCrLf &
                " FROM TB_CARTAO_ORCAMENTO C WITH (UPDLOCK) " & vbCrLf &
                " LEFT OUTER JOIN TB_ORCAMENTOS O ON " & vbCrLf &
                " O.NRO_ORCAMENTO = C.NRO_ORCAMENTO AND " & vbCrLf &
                " O.DTA_ORCAMENTO = C.DTA_ORCAMENTO " & vbCrLf &
                " LEFT OUTER JOIN TB_CLIENTE CL ON " & vbCrLf &
                " CL.COD_CLIENTE = O.COD_CLIENTE " & vbCrLf &
                " LEFT OUTER JOIN TB_USUARIO_SISTEMA US " & vbCrLf &
                " ON US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbCrLf &
                " LEFT OUTER JOIN TB_TIPO_FRETE TF ON " & vbCrLf &
                " TF.COD_TIPO_FRETE = O.COD_TIPO_FRETE " & vbCrLf

            ' With bVCartao True, the card number is always the only filter, even when it is
            ' empty, so an empty sComanda matches only a card stored with an empty number.
            If bVCartao = False Then
                If bCheck = True Then
                    ' With no card given, cards without a budget are excluded. The status test on
                    ' O, which is outer-joined, also drops cards whose budget row is missing.
                    If sComanda = String.Empty Then
                        sCmd &= "" &
                        " WHERE " & vbCrLf &
                        " (ISNULL(C.NRO_ORCAMENTO,'') <> '' AND " & vbCrLf &
                        " O.STS_ORCAMENTO NOT IN ('Q','U','D')) " & vbCrLf
                    Else
                        sCmd &= "" &
                        " WHERE " & vbCrLf &
                        " (C.NRO_CARTAO ='" & EscapaAspas(sComanda) & "') " & vbCrLf
                    End If
                Else
                    If sComanda <> String.Empty Then
                        sCmd &= "" &
                        " WHERE " & vbCrLf &
                        " (C.NRO_CARTAO ='" & EscapaAspas(sComanda) & "') " & vbCrLf
                    Else
                        ' This branch ends without vbCrLf. The user conditions appended below
                        ' begin with a space, so the text still parses.
                        sCmd &= "" & _
                        " WHERE " & vbCrLf & _
                        " ISNULL(C.NRO_ORCAMENTO,'') <> '' "
                    End If
                End If

                ' Example: sComanda empty, bCheck False and sUser "7" give WHERE
                ' ISNULL(C.NRO_ORCAMENTO,'') <> '' AND O.COD_ATENDENTE = '7' AND O.STS_ORCAMENTO
                ' NOT IN ('Q','C','D'). Both bCheck False branches above have already appended
                ' WHERE, so the first branch below is the one taken.
                If bCheck = False Then
                    If sUser <> String.Empty Then
                        If sCmd.IndexOf("WHERE") >= 0 Then
                            ' When a card number is given, this adds the same card condition the
                            ' WHERE already holds. That does not change the result.
                            If sComanda <> String.Empty Then
                                sCmd &= "" &
                                " AND C.NRO_CARTAO ='" & EscapaAspas(sComanda) & "' " & vbCrLf
                            End If
                            sCmd &= "" &
                            " AND O.COD_ATENDENTE = '" & EscapaAspas(sUser) & "' " & vbCrLf &
                            " AND O.STS_ORCAMENTO NOT IN ('Q','C','D')  "
                        Else
                            sCmd &= "" &
                            " WHERE " & vbCrLf
                            If sComanda <> String.Empty Then
                                sCmd &= " C.NRO_CARTAO ='" & EscapaAspas(sComanda) & "' " & vbCrLf
                                sCmd &= "" &
                                " AND O.COD_ATENDENTE = '" & EscapaAspas(sUser) & "' " & vbCrLf &
                                " AND O.STS_ORCAMENTO NOT IN ('Q','C','D')  "
                            Else
                                sCmd &= "" &
                                "O.COD_ATENDENTE = '" & EscapaAspas(sUser) & "' " & vbCrLf &
                                " AND O.STS_ORCAMENTO NOT IN ('Q','C','D')  "
                            End If
                        End If
                    End If
                End If
            Else
                sCmd &= "" & _
                " WHERE " & vbCrLf & _
                " C.NRO_CARTAO ='" & EscapaAspas(sComanda) & "' " & vbCrLf
            End If

            sCmd &= "" & _
                    " ORDER BY C.NRO_CARTAO " & vbCrLf
            Return sCmd
        Catch ex As Exception
            ' Any failure is rethrown as a new exception whose message names this method and
            ' carries the original message. The original exception and its stack trace are not
            ' attached.
            Throw New Exception("Erro SelectComanda" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Doubles every single quote so a value stays inside its SQL string literal. For example,
    ''' O'NEIL becomes O''NEIL. Nothing is returned unchanged, and VB concatenation then treats it
    ''' as an empty string, so a null argument becomes ''.
    ''' </summary>
    Private Shared Function EscapaAspas(sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

End Class
