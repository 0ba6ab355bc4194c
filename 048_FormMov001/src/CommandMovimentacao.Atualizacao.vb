' Builds SQL command text for stock movement work: it reads an invoice with its store and items,
' lists store-to-store transfers with optional filters, looks up a situation, and updates product
' classification, lots, movement invoice data, product stock and transfer status. Every method is
' Shared and only returns a string, so the caller must run it and bind any named parameters.
' Free-text values pass through TextoSql and are then wrapped in single quotes. Decimals are
' written with the culture's comma turned into a period. Every method except SelectNota wraps its
' work in Try and returns an empty string when building fails, so callers should treat an empty
' result as no command.
Imports XmlDown

Imports System.Windows.Forms.MonthCalendar

Partial Public Class CommandMovimentacao

    ''' <summary>
    ''' Returns one batch of three SELECT statements for the order iIdePedido, which gives three
    ''' result sets in a fixed order: store data, invoice header, then invoice items. Callers that
    ''' read the sets by position depend on this order. The id is an Integer, so it is concatenated
    ''' directly without quoting.
    ''' </summary>
    Public Shared Function SelectNota(ByVal iIdePedido As Integer) As String
        Dim sSQL As String

        ' First result set: the issuing store's registration and address. It starts from TB_NOTA
        ' and left-joins TB_EMPRESAS on COD_LOJA, so an invoice whose store is missing still
        ' returns one row with NULL store columns.
        sSQL = " SELECT  " & vbCrLf & _
                " E.COD_LOJA, " & vbCrLf & _
                " E.DSC_BAIRRO, " & vbCrLf & _
                " E.DSC_ENDERECO, " & vbCrLf & _
                " E.DSC_INSCRICAO_ESTADUAL, " & vbCrLf & _
                " E.DSC_RAZAO_SOCIAL, " & vbCrLf & _
                " E.DSC_MUNICIPIO, " & vbCrLf & _
                " E.NRO_CEP, " & vbCrLf & _
                " E.NRO_CNPJ, " & vbCrLf & _
                " E.NRO_DDD, " & vbCrLf & _
                " E.NRO_TELEFONE, " & vbCrLf & _
                " E.NRO_IMOVEL, " & vbCrLf & _
                " E.UF " & vbCrLf & _
                " FROM TB_NOTA N " & vbCrLf & _
                " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbCrLf & _
                " E.COD_LOJA = N.COD_LOJA " & vbCrLf & _
                " WHERE  " & vbCrLf & _
                " IDE_PEDIDO=" & iIdePedido & " " & vbCrLf

        ' Second result set: the invoice header row. GETDATE() adds the database server's current
        ' time as DATA. ISNULL turns NULL quantity and value columns into 0, so readers can
        ' convert them to numbers without checking for DBNull.
        sSQL &= " SELECT " & vbCrLf & _
                " GETDATE() AS DATA, " & vbCrLf & _
                " COD_LOJA,  " & vbCrLf & _
                " COD_RELACIONA,  " & vbCrLf & _
                " COD_FRETE,  " & vbCrLf & _
                " COD_MAQ,  " & vbCrLf & _
                " DSC_ADICIONAL,  " & vbCrLf & _
                " DSC_BAIRRO,  " & vbCrLf & _
                " DSC_COMPLEMENTO_TRANS,  " & vbCrLf & _
                " DSC_ENDERECO_TRANS,  " & vbCrLf & _
                " DSC_FANTASIA_TRANS,  " & vbCrLf & _
                " DSC_INSCRICAO_TRANS,  " & vbCrLf & _
                " DSC_MARCA_TRANS,  " & vbCrLf & _
                " DSC_MUNICIPIO_TRANS,  " & vbCrLf & _
                " DTA_EMISSAO,  " & vbCrLf & _
                " DTA_HRA_NOTA,  " & vbCrLf & _
                " DTA_VENCIMENTO,  " & vbCrLf & _
                " FLAG_SITUACAO,  " & vbCrLf & _
                " FLAG_RELACIONA,  " & vbCrLf & _
                " IDE_PEDIDO,  " & vbCrLf & _
                " KEY_ELETRONICA,  " & vbCrLf & _
                " KEY_VALIDACAO,  " & vbCrLf & _
                " NRO_CEP,  " & vbCrLf & _
                " NRO_CFOP,  " & vbCrLf & _
                " NRO_CNPJ,  " & vbCrLf & _
                " NRO_CNPJ_TRANS,  " & vbCrLf & _
                " NRO_FONE_TRANS,  " & vbCrLf & _
                " NRO_MODELO,  " & vbCrLf & _
                " NRO_NOTA,  " & vbCrLf & _
                " NRO_PERIODO,  " & vbCrLf & _
                " NRO_SERIE,  " & vbCrLf & _
                " NRO_SSERIE,  " & vbCrLf & _
                " NRO_TRANS,  " & vbCrLf & _
                " PLC_VEICULO,  " & vbCrLf & _
                " ISNULL(QTA_PRODUTO,0) AS QTA_PRODUTO,  " & vbCrLf & _
                " ISNULL(QTA_ITENS,0) AS QTA_ITENS,  " & vbCrLf & _
                " QTA_PARCELA,  " & vbCrLf & _
                " QTA_TRANS,  " & vbCrLf & _
                " QTA_PESO_LIQUIDO,  " & vbCrLf & _
                " QTA_PESO_BRUTO,  " & vbCrLf & _
                " UF_NOTA,  " & vbCrLf & _
                " UF_TRANS,  " & vbCrLf & _
                " UF_ENDERECO,  " & vbCrLf & _
                " ISNULL(VLR_BASE,0) AS VLR_BASE,  " & vbCrLf & _
                " ISNULL(VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA,  " & vbCrLf & _
                " ISNULL(VLR_BRUTO,0) AS VLR_BRUTO,  " & vbCrLf & _
                " ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO,  " & vbCrLf & _
                " ISNULL(VLR_DESPESAS,0) AS VLR_DESPESAS,  " & vbCrLf & _
                " ISNULL(VLR_FRETE,0) AS VLR_FRETE ,  " & vbCrLf & _
                " ISNULL(VLR_FRETE_TRANS,0) AS VLR_FRETE_TRANS,  " & vbCrLf & _
                " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO,  " & vbCrLf & _
                " ISNULL(VLR_ICMS,0) AS VLR_ICMS,  " & vbCrLf & _
                " ISNULL(VLR_ISENTO,0) AS VLR_ISENTO,  " & vbCrLf & _
                " ISNULL(VLR_NOTA,0) AS VLR_NOTA,  " & vbCrLf & _
                " ISNULL(VLR_OUTROS,0) AS VLR_OUTROS,  " & vbCrLf & _
                " ISNULL(VLR_PARCELA,0) AS VLR_PARCELA,  " & vbCrLf & _
                " ISNULL(VLR_REPASSE,0) AS VLR_REPASSE,  " & vbCrLf & _
                " ISNULL(VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO,  " & vbCrLf & _
                " ISNULL(VLR_SEGU,0) AS VLR_SEGU,  " & vbCrLf & _
                " ISNULL(VLR_SUBSTITUIDO,0) AS VLR_SUBSTITUIDO,  " & vbCrLf & _
                " COD_USUARIO_SISTEMA,  " & vbCrLf & _
                " DTA_ULT_ALTERACAO,  " & vbCrLf & _
                " ISNULL(VLR_DESCONTO_GERAL,0) AS VLR_DESCONTO_GERAL,  " & vbCrLf & _
                " ISNULL(VLR_IPI,0) AS VLR_IPI " & vbCrLf & _
                " FROM TB_NOTA " & vbCrLf & _
                " WHERE  " & vbCrLf & _
                " IDE_PEDIDO=" & iIdePedido & " " & vbCrLf

        ' Third result set: the movement items belonging to the invoice. Items are matched by
        ' FLG_MOVIMENTACAO 'N' and by the invoice's store, NRO_NOTA (compared with
        ' NRO_MOVIMENTACAO) and DTA_HRA_NOTA (compared with DTA_MOVIMENTACAO). Each scalar
        ' subquery must find at most one TB_NOTA row for the order; otherwise SQL Server fails the
        ' batch.
        sSQL &= " SELECT " & vbCrLf & _
                " COD_LOJA,  " & vbCrLf & _
                " COD_PRODUTO,  " & vbCrLf & _
                " NRO_MOVIMENTACAO,  " & vbCrLf & _
                " FLG_MOVIMENTACAO,  " & vbCrLf & _
                " DTA_MOVIMENTACAO,  " & vbCrLf & _
                " IDE_SEQFIS,  " & vbCrLf & _
                " DSC_PRODUTO,  " & vbCrLf & _
                " PER_DESC_1,  " & vbCrLf & _
                " PER_DESC_2,  " & vbCrLf & _
                " PER_DESC_3,  " & vbCrLf & _
                " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1,  " & vbCrLf & _
                " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2,  " & vbCrLf & _
                " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3,  " & vbCrLf & _
                " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA,  " & vbCrLf & _
                " ISNULL(VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL,  " & vbCrLf & _
                " COD_VENDEDOR,  " & vbCrLf & _
                " ISNULL(VLR_ITEM,0) AS VLR_ITEM,  " & vbCrLf & _
                " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO,  " & vbCrLf & _
                " ISNULL(QTD_ESTOQUE,0) AS QTD_ESTOQUE,  " & vbCrLf & _
                " ISNULL(QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTQOUE_ANTERIOR,  " & vbCrLf & _
                " NRO_CRM,  " & vbCrLf & _
                " COD_OCORRENCIA_ESTOQUE,  " & vbCrLf & _
                " FLG_PREMIO,  " & vbCrLf & _
                " STS_ITEM_MOVIMENTACAO,  " & vbCrLf & _
                " DIA_DURACAO,  " & vbCrLf & _
                " DTA_DURACAO,  " & vbCrLf & _
                " IDE_MAQUINA,  " & vbCrLf & _
                " ISNULL(VLR_PMU,0) AS VLR_PMU,  " & vbCrLf & _
                " ISNULL(VLR_COMPRA,0) AS VLR_COMPRA,  " & vbCrLf & _
                " QTD_EMBALAGEM,  " & vbCrLf & _
                " DSC_CLASSIFICACAO,  " & vbCrLf & _
                " NRO_CFOP,  " & vbCrLf & _
                " ISNULL(VLR_IPI,0) AS VLR_IPI,  " & vbCrLf & _
                " COD_TRIBUTACAO,  " & vbCrLf & _
                " COD_UNIDADE,  " & vbCrLf & _
                " COD_SITUACAO,  " & vbCrLf & _
                " ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO,  " & vbCrLf & _
                " ISNULL(PER_SITUACAO,0) AS PER_SITUACAO,  " & vbCrLf & _
                " ISNULL(VLR_ICMS,0) AS VLR_ICMS,  " & vbCrLf & _
                " COD_MVA,  " & vbCrLf & _
                " ISNULL(VLR_MVA,0) AS VLR_MVA,  " & vbCrLf & _
                " NRO_CGCPF,  " & vbCrLf & _
                " QTD_ATENDIDO,  " & vbCrLf & _
                " QTD_PEDIDO,  " & vbCrLf & _
                " QTD_RECEBIDO,  " & vbCrLf & _
                " COD_ORIGEM,  " & vbCrLf & _
                " FLG_CGCPF,  " & vbCrLf & _
                " DSC_OPERACAO,  " & vbCrLf & _
                " COD_PIS,  " & vbCrLf & _
                " FLG_PIS,  " & vbCrLf & _
                " COD_COFINS,  " & vbCrLf & _
                " FLG_COFINS,  " & vbCrLf & _
                " FLG_OPERACAO,  " & vbCrLf & _
                " ISNULL(VLR_BASE,0) AS VLR_BASE,  " & vbCrLf & _
                " ISNULL(VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO,  " & vbCrLf & _
                " DTA_ULT_ALTERACAO,  " & vbCrLf & _
                " FLG_PRIMEIRO,  " & vbCrLf & _
                " FLG_CONTROLE,  " & vbCrLf & _
                " NRO_LOTE,  " & vbCrLf & _
                " COD_ADMINISTRADOR,  " & vbCrLf & _
                " FLG_KIT,  " & vbCrLf & _
                " VLR_TROCA " & vbCrLf & _
                " FROM TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                " WHERE  " & vbCrLf & _
                " FLG_MOVIMENTACAO ='N' AND  " & vbCrLf & _
                " COD_LOJA = (SELECT COD_LOJA FROM TB_NOTA WHERE IDE_PEDIDO = " & iIdePedido & ") AND  " & vbCrLf & _
                " NRO_MOVIMENTACAO = (SELECT NRO_NOTA FROM TB_NOTA WHERE IDE_PEDIDO = " & iIdePedido & ") AND  " & vbCrLf & _
                " DTA_MOVIMENTACAO = (SELECT DTA_HRA_NOTA FROM TB_NOTA WHERE IDE_PEDIDO = " & iIdePedido & ") " & vbCrLf

        ' The three statements are separated only by line breaks, which SQL Server accepts as one
        ' batch.
        Return sSQL
    End Function

    ''' <summary>
    ''' Builds the transfer listing query. sFlgTransLoja picks the filter set: "S" filters on
    ''' destination store and DTA_ATENDIDO, "E" on origin store and DTA_RECEBIDO, "P" on origin
    ''' store and DTA_PEDIDO. Any other value ignores sCodLoja and matches the date range against
    ''' either date. Empty filter arguments add no condition. A null sFlgTransLoja throws on ToUpper
    ''' and yields an empty string.
    ''' </summary>
    Public Shared Function SelectTrans(ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sFlgTransLoja As String, ByVal sCodLoja As String, ByVal sCodOcor As String) As String
        Dim sSQL As String
        ' Holds the subselect columns that later replace the @QTD placeholder in the select list.
        Dim sQuantidade As String = New String(String.Empty)

        Try
            ' The String.Empty checks below test these converted values, not the raw arguments.
            sDtInicio = TextoSql(sDtInicio)
            sDtFinal = TextoSql(sDtFinal)
            sCodLoja = TextoSql(sCodLoja)
            sCodOcor = TextoSql(sCodOcor)

            ' The base query has no WHERE of its own, so the first filter appended opens the
            ' clause and each later one adds AND. @QTD is kept as a placeholder until the filters
            ' are in place.
            sSQL = " SELECT  " & vbCrLf & _
                   " T.COD_LOJA_ORIGEM, " & vbCrLf & _
                   " T.COD_LOJA_DESTINO, " & vbCrLf & _
                   " @QTD " & vbCrLf & _
                   " T.COD_USUARIO_ATENDIDO, " & vbCrLf & _
                   " T.COD_USUARIO_PEDIDO, " & vbCrLf & _
                   " T.COD_USUARIO_RECEBIDO, " & vbCrLf & _
                   " T.COD_ENTREGADO, " & vbCrLf & _
                   " T.DSC_OBSERVACAO, " & vbCrLf & _
                   " T.DTA_ATENDIDO, " & vbCrLf & _
                   " T.DTA_PEDIDO, " & vbCrLf & _
                   " T.DTA_RECEBIDO, " & vbCrLf & _
                   " T.FLAG_TRANSLOJA, " & vbCrLf & _
                   " T.IDE_NOTA, " & vbCrLf & _
                   " T.NRO_TRANSLOJA  " & vbCrLf & _
                   " FROM TB_TRANSLOJA T (NOLOCK) " & vbCrLf & _
                   " LEFT OUTER JOIN TB_MOVIMENTACAO M (NOLOCK) ON " & vbCrLf & _
                   " M.NRO_TRANSLOJA = T.NRO_TRANSLOJA " & vbCrLf & _
                   " LEFT OUTER JOIN TB_OCORRENCIA_ESTOQUE O (NOLOCK) ON " & vbCrLf & _
                   " O.COD_OCORRENCIA_ESTOQUE = M.COD_OCORRENCIA_ESTOQUE AND " & vbCrLf & _
                   " O.TIP_OCORRENCIA_ESTOQUE = M.FLG_OPERACAO " & vbCrLf



            ' Example: "S" with store "01" and no dates or occurrence gives " WHERE
            ' T.COD_LOJA_DESTINO = '01' " and then " AND O.TIP_OCORRENCIA_ESTOQUE = 'S' ".
            If sFlgTransLoja.ToUpper = "S" Then 'SAIDAS

                If Not sCodLoja = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.COD_LOJA_DESTINO = '" & sCodLoja & "' "
                    Else
                        sSQL &= " AND T.COD_LOJA_DESTINO = '" & sCodLoja & "' "
                    End If
                End If

                If Not sDtInicio = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.DTA_ATENDIDO > = '" & sDtInicio & "' "
                    Else
                        sSQL &= " AND T.DTA_ATENDIDO > = '" & sDtInicio & "' "
                    End If
                End If

                If Not sDtFinal = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.DTA_ATENDIDO <= '" & sDtFinal & "' "
                    Else
                        sSQL &= " AND T.DTA_ATENDIDO <= '" & sDtFinal & "' "
                    End If
                End If


                If Not sCodOcor = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    Else
                        sSQL &= " AND O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    End If
                End If

                ' The occurrence type filter is always added in the S, E and P branches. O is
                ' left-joined, so a transfer without a matching occurrence has NULL there and is
                ' excluded.
                If sSQL.IndexOf("WHERE") < 0 Then
                    sSQL &= " WHERE O.TIP_OCORRENCIA_ESTOQUE = 'S' " & vbCrLf
                Else
                    sSQL &= " AND O.TIP_OCORRENCIA_ESTOQUE = 'S' " & vbCrLf
                End If


            ElseIf sFlgTransLoja.ToUpper = "E" Then 'ENTRADAS

                ' Entries filter on the origin store, with the date range applied to DTA_RECEBIDO.
                If Not sCodLoja = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.COD_LOJA_ORIGEM = '" & sCodLoja & "' "
                    Else
                        sSQL &= " AND T.COD_LOJA_ORIGEM = '" & sCodLoja & "' "
                    End If
                End If

                If Not sDtInicio = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.DTA_RECEBIDO > = '" & sDtInicio & "' "
                    Else
                        sSQL &= " AND T.DTA_RECEBIDO > = '" & sDtInicio & "' "
                    End If
                End If

                If Not sDtFinal = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.DTA_RECEBIDO <= '" & sDtFinal & "' "
                    Else
                        sSQL &= " AND T.DTA_RECEBIDO <= '" & sDtFinal & "' "
                    End If
                End If

                If Not sCodOcor = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    Else
                        sSQL &= " AND O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    End If
                End If

                If sSQL.IndexOf("WHERE") < 0 Then
                    sSQL &= " WHERE O.TIP_OCORRENCIA_ESTOQUE = 'E' " & vbCrLf
                Else
                    sSQL &= " AND O.TIP_OCORRENCIA_ESTOQUE = 'E' " & vbCrLf
                End If


            ElseIf sFlgTransLoja.ToUpper = "P" Then
                'RETENCAO
                If Not sCodLoja = String.Empty Then
                    ' The "P" branch also filters on the origin store, but it applies the date
                    ' range to DTA_PEDIDO and requires occurrence type 'P'.
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.COD_LOJA_ORIGEM = '" & sCodLoja & "' "
                    Else
                        sSQL &= " AND T.COD_LOJA_ORIGEM = '" & sCodLoja & "' "
                    End If
                End If

                If Not sDtInicio = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.DTA_PEDIDO > = '" & sDtInicio & "' "
                    Else
                        sSQL &= " AND T.DTA_PEDIDO > = '" & sDtInicio & "' "
                    End If
                End If

                If Not sDtFinal = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE T.DTA_PEDIDO <= '" & sDtFinal & "' "
                    Else
                        sSQL &= " AND T.DTA_PEDIDO <= '" & sDtFinal & "' "
                    End If
                End If

                If Not sCodOcor = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    Else
                        sSQL &= " AND O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    End If
                End If

                If sSQL.IndexOf("WHERE") < 0 Then
                    sSQL &= " WHERE O.TIP_OCORRENCIA_ESTOQUE = 'P' " & vbCrLf
                Else
                    sSQL &= " AND O.TIP_OCORRENCIA_ESTOQUE = 'P' " & vbCrLf
                End If


            Else
                ' No store or occurrence type filter is added here. With both dates, a transfer
                ' matches if either its attended date or its received date falls in the range.
                ' With one date, either date may meet that bound. With no dates and no occurrence
                ' code, no WHERE is added and every transfer is returned.
                If Not sDtInicio = String.Empty AndAlso Not sDtFinal = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE ((T.DTA_ATENDIDO >= '" & sDtInicio & "' AND T.DTA_ATENDIDO <= '" & sDtFinal & "' ) OR (T.DTA_RECEBIDO >= '" & sDtInicio & "' AND T.DTA_RECEBIDO <= '" & sDtFinal & "'))  "
                    Else
                        sSQL &= " AND ((T.DTA_ATENDIDO >= '" & sDtInicio & "' AND T.DTA_ATENDIDO <= '" & sDtFinal & "' ) OR (T.DTA_RECEBIDO >= '" & sDtInicio & "' AND T.DTA_RECEBIDO <= '" & sDtFinal & "'))  "
                    End If
                ElseIf Not sDtInicio = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE (T.DTA_ATENDIDO > = '" & sDtInicio & "' OR T.DTA_RECEBIDO >= '" & sDtInicio & "')  "
                    Else
                        sSQL &= " AND (T.DTA_ATENDIDO > = '" & sDtInicio & "' OR T.DTA_RECEBIDO >= '" & sDtInicio & "')  "
                    End If
                ElseIf Not sDtFinal = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE (T.DTA_ATENDIDO <= '" & sDtFinal & "' OR T.DTA_RECEBIDO <= '" & sDtFinal & "') "
                    Else
                        sSQL &= " AND (T.DTA_RECEBIDO <= '" & sDtFinal & "' OR T.DTA_RECEBIDO <= '" & sDtFinal & "') "
                    End If
                End If

                ' Applies the occurrence code filter in the fallback branch, in addition to any
                ' date condition built above.
                If Not sCodOcor = String.Empty Then
                    If sSQL.IndexOf("WHERE") < 0 Then
                        sSQL &= " WHERE O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    Else
                        sSQL &= " AND O.COD_OCORRENCIA_ESTOQUE = '" & sCodOcor & "' "
                    End If
                End If

            End If

            ' Each correlated subselect returns a store or user description for the row's codes.
            ' Each one ends with a comma because it sits before T.COD_USUARIO_ATENDIDO in the
            ' select list.
            sQuantidade = " (SELECT DSC_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = T.COD_LOJA_ORIGEM) AS DSC_ORIGEM, " & vbCrLf & _
                          " (SELECT DSC_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = T.COD_LOJA_DESTINO) AS DSC_DESTINO, " & vbCrLf & _
                          " (SELECT DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = T.COD_USUARIO_ATENDIDO) AS USUARIO_ATENDIDO, " & vbCrLf & _
                          " (SELECT DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = T.COD_USUARIO_RECEBIDO) AS USUARIO_RECEBIDO, " & vbCrLf



            ' The replacement must come after the filters are built: these subselects contain
            ' "WHERE", and inserting them earlier would make the IndexOf checks start the first
            ' filter with AND instead of WHERE.
            sSQL = sSQL.Replace("@QTD", sQuantidade)

        Catch ex As Exception
            ' Any failure while building, such as a null flag, returns an empty string rather than
            ' a partial query.
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns the query for one situation code and its description. If the code does not exist,
    ''' the query returns no rows.
    ''' </summary>
    Public Shared Function Situacao(ByVal sCodSituacao As String) As String
        Dim sSQL As String

        Try
            sSQL = " SELECT " & _
                 " COD_SITUACAO, " & _
                 " DSC_SITUACAO " & _
                 " FROM TB_SITUACAO (NOLOCK) " & _
                 " WHERE " & _
                 " COD_SITUACAO = '" & TextoSql(sCodSituacao) & "'"

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets the classification code on every TB_PRODUTO_BASICO row for the
    ''' given product code.
    ''' </summary>
    Public Shared Function UpdateClassificacao(ByVal sCodClassificacao As String, ByVal sCodProd As String) As String
        Dim sSQL As String
        Try
            sSQL = " UPDATE TB_PRODUTO_BASICO SET " & _
                   " COD_CLASSIFICACAO ='" & TextoSql(sCodClassificacao) & "' " & _
                   " WHERE " & _
                   " COD_PRODUTO = '" & TextoSql(sCodProd) & "' "

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets a lot's quantity to dQtaLote, which replaces the old quantity
    ''' rather than adding to it. It also marks the lot 'A' and stamps the change time. The row is
    ''' chosen by lot number, product, movement number and the store code from
    ''' Almevik.ProPublicas.sCodLoja, not from an argument.
    ''' </summary>
    Public Shared Function UpdateLote(ByVal sCodProd As String, ByVal sLote As String, ByVal dQtaLote As Decimal, ByVal sNroMovL As String) As String
        Dim sSQL As String
        Try
            ' ToString uses the current culture, so 12.5 may print as "12,5". Replacing the comma
            ' gives "12.5", which SQL reads as a number.
            sSQL = " UPDATE TB_LOTE SET " & vbCrLf & _
                   " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
                   " QTA_LOTE = " & dQtaLote.ToString.Replace(",", ".") & ", " & vbCrLf & _
                   " STATUS_LOTE='A'" & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " NRO_LOTE ='" & TextoSql(sLote) & "' AND " & vbCrLf & _
                   " COD_PRODUTO = '" & TextoSql(sCodProd) & "' AND " & vbCrLf & _
                   " COD_LOJA='" & TextoSql(Almevik.ProPublicas.sCodLoja) & "' AND " & vbCrLf & _
                   " NRO_MOVIMENTACAO='" & TextoSql(sNroMovL) & "'"

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function


    ''' <summary>
    ''' Builds one IF/ELSE batch that inserts a new lot row or changes the quantity of an existing
    ''' one. A lot is identified by store, product, lot number, manufacture date and expiry date.
    ''' sTipoMov "E" adds dQtd, "S" subtracts it, and any other value sets the quantity to dQtd. A
    ''' lot's status is 'A' while its resulting quantity is above zero and 'E' otherwise.
    ''' </summary>
    Public Shared Function UpdateQtdLote(ByVal dQtd As Decimal, ByVal sCodProd As String, ByVal sNroLote As String, ByVal sCodLoja As String, ByVal sNroMov As String, ByVal sDtMov As String, ByVal sTipoMov As String, ByVal sdtVenc As String, ByVal sdtFab As String) As String
        Dim sSQL As String
        Dim oAuxiliar As New Auxiliares.Data
        Dim sCompl As String = New String(String.Empty)

        Try
            ' The arguments are reassigned here, so every later concatenation reuses the converted
            ' values.
            sCodProd = TextoSql(sCodProd)
            sNroLote = TextoSql(sNroLote)
            sCodLoja = TextoSql(sCodLoja)
            sNroMov = TextoSql(sNroMov)
            sDtMov = TextoSql(sDtMov)
            sTipoMov = TextoSql(sTipoMov)
            sdtVenc = TextoSql(sdtVenc)
            sdtFab = TextoSql(sdtFab)

            ' The insert happens only when no matching lot exists and the type is not 'S'. The
            ' type is compared as a literal inside SQL, so an 'S' movement always takes the UPDATE
            ' branch. That update changes no row when the lot is missing.
            sSQL = "IF NOT EXISTS(SELECT TOP 1 NRO_LOTE FROM TB_LOTE " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf & _
                    " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
                    " NRO_LOTE = '" & sNroLote & "' AND" & vbCrLf & _
                    " DTA_FABRICACAO = '" & sdtFab & "' AND" & vbCrLf & _
                    " DTA_VENCIMENTO = '" & sdtVenc & "') AND '" & sTipoMov & "' <> 'S' " & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                     vbTab & vbTab & _
                      "INSERT INTO TB_LOTE(" & vbCrLf & _
                      " NRO_LOTE," & vbCrLf & _
                      " COD_PRODUTO," & vbCrLf & _
                      " COD_LOJA," & vbCrLf & _
                      " NRO_MOVIMENTACAO," & vbCrLf & _
                      " DTA_MOVIMENTACAO," & vbCrLf & _
                      " STATUS_LOTE," & vbCrLf & _
                      " QTA_LOTE," & vbCrLf & _
                      " DTA_VENCIMENTO," & vbCrLf & _
                      " DTA_FABRICACAO," & vbCrLf & _
                      " DTA_ULT_ALTERACAO," & vbCrLf & _
                      " QTA_ENTRADA) VALUES (" & vbCrLf & _
                     " '" & sNroLote & "', " & vbCrLf & _
                     " '" & sCodProd & "', " & vbCrLf & _
                     " '" & sCodLoja & "', " & vbCrLf & _
                     " '" & sNroMov & "', " & vbCrLf & _
                     " '" & sDtMov & "', " & vbCrLf

            ' On insert the status comes from dQtd alone: an "E" movement of 5 gives 'A', an "E"
            ' movement of 0 gives 'E', and any other type is stored as 'E'.
            If sTipoMov.ToUpper = "E" Then
                sSQL &= " (CASE WHEN " & dQtd.ToString.Replace(",", ".") & " > 0 THEN 'A' ELSE 'E' END), " & vbCrLf
            Else
                sSQL &= "'E', " & vbCrLf
            End If

            ' The new row starts with QTA_LOTE equal to dQtd and records the same amount as
            ' QTA_ENTRADA.
            sSQL &= dQtd.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " '" & sdtVenc & "', " & vbCrLf & _
                    " '" & sdtFab & "', " & vbCrLf & _
                    " GETDATE()," & vbCrLf & _
                    " '" & dQtd.ToString.Replace(",", ".") & "')" & vbCrLf & _
                    " END" & vbCrLf

            ' The ELSE branch runs when the lot already exists, or when the type is 'S'.
            sSQL &= " ELSE" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                        vbTab & vbTab & _
                        "UPDATE TB_LOTE SET" & vbCrLf

            ' In a SQL Server SET, QTA_LOTE on the right side is the value before the update, so
            ' the status CASE sees the same result as the new quantity. Example: a lot holding 10
            ' with "S" and 4 becomes 6 and 'A'. With "S" and 10 it becomes 0 and 'E'.
            If sTipoMov = "E" Then
                sSQL += " QTA_LOTE = QTA_LOTE + " & dQtd.ToString.Replace(",", ".") & " ," & vbCrLf & _
                        " STATUS_LOTE = (CASE WHEN QTA_LOTE + " & dQtd.ToString.Replace(",", ".") & " > 0 THEN 'A' ELSE 'E' END)," & vbCrLf
            ElseIf sTipoMov = "S" Then
                sSQL += " QTA_LOTE = QTA_LOTE - " & dQtd.ToString.Replace(",", ".") & " ," & vbCrLf & _
                        " STATUS_LOTE = (CASE WHEN QTA_LOTE - " & dQtd.ToString.Replace(",", ".") & " > 0 THEN 'A' ELSE 'E' END)," & vbCrLf
            Else
                sSQL += " QTA_LOTE = " & dQtd.ToString.Replace(",", ".") & " ," & vbCrLf & _
                        " STATUS_LOTE = (CASE WHEN " & dQtd.ToString.Replace(",", ".") & " > 0 THEN 'A' ELSE 'E' END)," & vbCrLf
            End If

            ' The two TOP 1 subqueries narrow the update to one movement of the lot. ORDER BY
            ' STATUS_LOTE puts 'A' before 'E', so an active row of the lot is preferred when
            ' several share the identifying columns.
            sSQL &= " DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf & _
                    " WHERE" & vbCrLf & _
                    " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
                    " COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf & _
                    " NRO_LOTE = '" & sNroLote & "' AND" & vbCrLf & _
                    " DTA_FABRICACAO = '" & sdtFab & "' AND" & vbCrLf & _
                    " DTA_VENCIMENTO = '" & sdtVenc & "' AND " & vbCrLf & _
                    " NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE WHERE  " & vbCrLf & _
                                                           "                       COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                                                           "                       COD_PRODUTO = '" & sCodProd & "' AND  " & vbCrLf & _
                                                           "                       NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                                                           "                       DTA_FABRICACAO = '" & sdtFab & "' AND " & vbCrLf & _
                                                           "                       DTA_VENCIMENTO = '" & sdtVenc & "' ORDER BY STATUS_LOTE ) AND " & vbCrLf & _
                    " DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE WHERE  " & vbCrLf & _
                                                           "                       COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                                                           "                       COD_PRODUTO = '" & sCodProd & "' AND  " & vbCrLf & _
                                                           "                       NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                                                           "                       DTA_FABRICACAO = '" & sdtFab & "' AND " & vbCrLf & _
                                                           "                       DTA_VENCIMENTO = '" & sdtVenc & "' ORDER BY STATUS_LOTE ) " & vbCrLf & _
                         " END " & vbCrLf


        Catch ex As Exception
            ' A failure while building the batch returns an empty string.
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    Public Shared Function UpdateNotaMov() As String
        Dim sSQL As String
        Try

            ' The row is found by store and movement number, and the change time comes from the
            ' server clock.
            sSQL = " UPDATE TB_MOVIMENTACAO SET " & vbCrLf & _
                   " NRO_NOTA = @NRONOTA, " & vbCrLf & _
                   " DTA_HRA_NOTA = @DTAHRANOTA, " & vbCrLf & _
                   " NRO_NFE = @NRONFE, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                   " WHERE" & vbCrLf & _
                   " COD_LOJA = @CODLOJA AND" & vbCrLf & _
                   " NRO_MOVIMENTACAO = @NROMOVIMENTACAO"

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Builds an UPDATE of one product's stock in one store. It changes the stock quantity by the
    ''' rule chosen from sFlgOper and always overwrites VALOR_PMU with dVlrPmu.
    ''' </summary>
    Public Shared Function UpdateProdMov(ByVal dQtaEst As Decimal, ByVal dVlrPmu As Decimal, ByVal sCodProd As String, ByVal scodloja As String, ByVal sFlgOper As String) As String
        Dim sSQL As String
        Try

            sSQL = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf
            ' "A" sets the stock to dQtaEst and "S" subtracts it. Any other flag, including an
            ' empty one, adds it. Example: stock 20 with dQtaEst 3 becomes 3, 17 or 23 under these
            ' three rules.
            If sFlgOper = "A" Then
                sSQL &= " QTA_ESTOQUE =" + dQtaEst.ToString.Replace(",", ".") & ", " & vbCrLf
            ElseIf sFlgOper = "S" Then
                sSQL &= " QTA_ESTOQUE = QTA_ESTOQUE - " + dQtaEst.ToString.Replace(",", ".") & ", " & vbCrLf
            Else
                sSQL &= " QTA_ESTOQUE = QTA_ESTOQUE + " + dQtaEst.ToString.Replace(",", ".") & ", " & vbCrLf
            End If


            ' VALOR_PMU is replaced by the given value, not recalculated from the current stock.
            sSQL &= " VALOR_PMU = " & dVlrPmu.ToString.Replace(",", ".") & ", " & vbCrLf & _
                       " DTA_ULT_ALTERACAO =GETDATE() " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_PRODUTO = '" & TextoSql(sCodProd) & "' AND " & vbCrLf & _
                       " COD_LOJA = '" & TextoSql(scodloja) & "' " & vbCrLf

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
    Public Shared Function UpdateTrans(ByVal cTipo As String) As String
        Dim sSQL As String
        Dim sFiltro As String = String.Empty

        Try

            ' The type is compared in upper case. For any other value sFiltro stays empty, so only
            ' the WHERE fragment is returned. A null type throws here and the method returns an
            ' empty string.
            Select Case cTipo.ToUpper
                Case "S"
                    sFiltro = " UPDATE TB_TRANSLOJA SET " & vbCrLf & _
                              " FLAG_TRANSLOJA = @FLAGTRANSLOJA, " & vbCrLf & _
                              " DTA_ATENDIDO = @DTAATENDIDO, " & vbCrLf & _
                              " COD_USUARIO_ATENDIDO = @CODUSUARIOATENDIDO "


                Case "E"
                    sFiltro = " UPDATE TB_TRANSLOJA SET " & vbCrLf & _
                              " FLAG_TRANSLOJA = @FLAGTRANSLOJA, " & vbCrLf & _
                              " DTA_RECEBIDO = @DTARECEBIDO, " & vbCrLf & _
                              " COD_USUARIO_RECEBIDO = @CODUSUARIORECEBIDO, " & vbCrLf & _
                              " DSC_OBSERVACAO =  @DSCOBSERVACAO"


            End Select

            ' Every type uses the same WHERE, so the statement updates only the transfer whose
            ' number is bound to @NROTRANSLOJA.
            sFiltro &= " WHERE " & vbCrLf & _
                      " NRO_TRANSLOJA = @NROTRANSLOJA "

            sSQL = sFiltro

        Catch ex As Exception
            ' Any exception while building the statement leads to an empty return value.
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function



End Class
