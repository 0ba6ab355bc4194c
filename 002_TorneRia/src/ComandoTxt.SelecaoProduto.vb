' Builds the text of a SQL query that lists active sales ('A') with their sale data and their item
' lines, optionally limited to a date range, and returns it as a string without running it.
Partial Public Class ComandoTxt

    ''' <summary>
    ''' A date is expected without a time part, because each bound appends its own time of day; an
    ''' empty argument, or Nothing (which Visual Basic compares as equal to String.Empty), leaves
    ''' that side of the range open.
    ''' </summary>
    Public Shared Function Selecao_Produto(ByVal sDtInicio As String,
                                           ByVal sDtFinal As String) As String
        Try
            ' Both joins are LEFT OUTER, so a sale with no item or no sale-data row still appears
            ' once, with nulls in those columns. Because item status must equal sale status, only
            ' items with status 'A' join. The 'I' flag sits in the ON clause, so a sale whose data
            ' rows have other flags is kept rather than dropped.
            Dim sCmd As String = " SELECT " & vbNewLine &
            " TB_DADOS_VENDAS.COD_CONSUMIDOR,  " & vbNewLine &
            " TB_DADOS_VENDAS.COD_CLIENTE , " & vbNewLine &
            " TB_VENDAS.NRO_VENDA, " & vbNewLine &
            " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
            " TB_VENDAS.COD_LOJA, " & vbNewLine &
            " TB_VENDAS.VLR_VENDA, " & vbNewLine &
            " TB_VENDAS.FLG_COMISSAO, " & vbNewLine &
            " TB_VENDAS.COO, " & vbNewLine &
            " TB_VENDAS.CCF, " & vbNewLine &
            " TB_VENDAS.STS_VENDA, " & vbNewLine &
            " TB_VENDAS.PER_FATURA, " & vbNewLine &
            " TB_VENDAS.ONLINE, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.FLG_CRM, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_DESC_1, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_DESC_2, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_DESC_3, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.IDE_MARQUINA, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.DIA_DURACAO " & vbNewLine &
            " FROM TB_VENDAS " & vbNewLine &
            " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
            " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
            " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
            " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
            " TB_DADOS_VENDAS.FLG_DADOS_VEDNAS = 'I' " & vbNewLine &
            " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbNewLine &
            " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
            " TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
            " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
            " TB_VENDAS.STS_VENDA = TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO " & vbNewLine &
            " WHERE " & vbNewLine &
            " TB_VENDAS.STS_VENDA = 'A' "

            If sDtInicio <> String.Empty Then
                ' Doubling single quotes keeps a quote in the argument from ending the SQL literal
                ' early.
                sCmd &= " AND TB_VENDAS.DTA_HRA_VENDA >= ' " & sDtInicio.Replace("'", "''") & " 00:00:00' "
            End If

            If sDtFinal <> String.Empty Then
                ' The 23:59:59 suffix makes the end day itself part of the range.
                sCmd &= " AND  TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & " 23:59:59' "
            End If

            Return sCmd

        Catch ex As Exception
            ' Any exception yields an empty string, so callers should check for it before running
            ' the query.
            Return String.Empty
        End Try
    End Function


End Class
