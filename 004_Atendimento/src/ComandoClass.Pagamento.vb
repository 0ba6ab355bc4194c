' Builds SQL INSERT text for one stock-movement item (TB_ITENS_MOVIMENTACAO) and for payments
' (TB_PAGAMENTOS), and returns it as a string for the caller to execute. The item builder turns
' every text field of the item into either the keyword NULL or a quoted literal with doubled
' single quotes. It writes numeric fields as dot-decimal text, then joins them in the same order
' as the column list. Two InsertPagamento overloads leave the sale number, store, date/time,
' client, consumer, installment count and system user as @ placeholders, which the caller must
' bind on the command before running it; InsertPagamento2 writes those values inline. Every
' payment amount passes through FormatarValorSql, and every builder catches any exception and
' returns an empty string, so callers should treat an empty result as failure and not execute it.
Imports System.Data.SqlClient
Imports Auxiliares.Class_Mensagem_Fiscal
Imports Auxiliares.Class_ServCall

Partial Public Class ComandoClass


    ''' <summary>
    ''' Monta o comando de insert de um item da movimentacao
    ''' </summary>
    ''' <param name="strItem">Estrutura Movimentacao itens</param>
    ''' <param name="bBaixaKit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InsertItemMovimentacao2(ByVal strItem As Almevik.ClassEstrutura.TB_ITENS_MOVIMENTACAO, Optional ByRef bBaixaKit As Boolean = True) As String


        ' Holds the finished INSERT text, or String.Empty when the Catch runs; the function copies
        ' it into its return value only after the Try block ends.
        Dim insert As String
        ' Set to "0" just before the command is built and written into both QTD_ESTOQUE and
        ' QTD_ESTOQUE_ANTERIOR, so every item row this method produces starts with zero in both
        ' stock columns, whatever the item carries.
        Dim sQTDOriginal As String = New String(String.Empty)


        ' Any exception raised while rewriting the fields or joining the text ends in the Catch
        ' below, and the caller then gets an empty string instead of a partial command.
        Try


            'adiciona as aspas em cada campo do item movimentacao
            If strItem.sCOD_ADMINISTRADOR Is Nothing OrElse strItem.sCOD_ADMINISTRADOR = String.Empty Then
                ' The bare keyword NULL, with no quotes around it, is what gets joined into
                ' VALUES, so the column receives SQL NULL and not the text 'NULL'; both Nothing
                ' and an empty string take this path.
                strItem.sCOD_ADMINISTRADOR = "NULL"
            Else
                ' Doubling each single quote and wrapping the result in quotes yields a valid SQL
                ' string literal, e.g. COPO D'AGUA becomes 'COPO D''AGUA'. The field is
                ' overwritten in place, so it must pass through this block exactly once before the
                ' concatenation: a second pass would wrap the already quoted value again.
                strItem.sCOD_ADMINISTRADOR = "'" & strItem.sCOD_ADMINISTRADOR.Replace("'", "''") & "'"
            End If

            ' Same NULL-or-quoted rewrite as above; every text field used in the VALUES list goes
            ' through one of these blocks, and a new text column needs its own block or its raw
            ' value would be joined unquoted.
            If strItem.sCOD_COFINS Is Nothing OrElse strItem.sCOD_COFINS = String.Empty Then
                strItem.sCOD_COFINS = "NULL"
            Else
                strItem.sCOD_COFINS = "'" & strItem.sCOD_COFINS.Replace("'", "''") & "'"
            End If

            If strItem.sCURVA_ABCQ Is Nothing OrElse strItem.sCURVA_ABCQ = String.Empty Then
                strItem.sCURVA_ABCQ = "NULL"
            Else
                strItem.sCURVA_ABCQ = "'" & strItem.sCURVA_ABCQ.Replace("'", "''") & "'"
            End If

            ' The four curve fields (ABCQ, ABCV, RANKQ, RANKV) are handled as text here, even when
            ' they hold numbers, and go into the INSERT as quoted literals.
            If strItem.sCURVA_ABCV Is Nothing OrElse strItem.sCURVA_ABCV = String.Empty Then
                strItem.sCURVA_ABCV = "NULL"
            Else
                strItem.sCURVA_ABCV = "'" & strItem.sCURVA_ABCV.Replace("'", "''") & "'"
            End If

            If strItem.sCURVA_RANKQ Is Nothing OrElse strItem.sCURVA_RANKQ = String.Empty Then
                strItem.sCURVA_RANKQ = "NULL"
            Else
                strItem.sCURVA_RANKQ = "'" & strItem.sCURVA_RANKQ.Replace("'", "''") & "'"
            End If

            If strItem.sCURVA_RANKV Is Nothing OrElse strItem.sCURVA_RANKV = String.Empty Then
                strItem.sCURVA_RANKV = "NULL"
            Else
                strItem.sCURVA_RANKV = "'" & strItem.sCURVA_RANKV.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_OCORRENCIA_ESTOQUE Is Nothing OrElse strItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty Then
                strItem.sCOD_OCORRENCIA_ESTOQUE = "NULL"
            Else
                strItem.sCOD_OCORRENCIA_ESTOQUE = "'" & strItem.sCOD_OCORRENCIA_ESTOQUE.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_MVA Is Nothing OrElse strItem.sCOD_MVA = String.Empty Then
                strItem.sCOD_MVA = "NULL"
            Else
                strItem.sCOD_MVA = "'" & strItem.sCOD_MVA.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_ORIGEM Is Nothing OrElse strItem.sCOD_ORIGEM = String.Empty Then
                strItem.sCOD_ORIGEM = "NULL"
            Else
                strItem.sCOD_ORIGEM = "'" & strItem.sCOD_ORIGEM.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_PIS Is Nothing OrElse strItem.sCOD_PIS = String.Empty Then
                strItem.sCOD_PIS = "NULL"
            Else
                strItem.sCOD_PIS = "'" & strItem.sCOD_PIS.Replace("'", "''") & "'"
            End If

            ' When the product code is empty, the row is sent with NULL in COD_PRODUTO; whether
            ' the database accepts that depends on the table definition, not on this method.
            If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then
                strItem.sCOD_PRODUTO = "NULL"
            Else
                strItem.sCOD_PRODUTO = "'" & strItem.sCOD_PRODUTO.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_SITUACAO Is Nothing OrElse strItem.sCOD_SITUACAO = String.Empty Then
                strItem.sCOD_SITUACAO = "NULL"
            Else
                strItem.sCOD_SITUACAO = "'" & strItem.sCOD_SITUACAO.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_TRIBUTACAO Is Nothing OrElse strItem.sCOD_TRIBUTACAO = String.Empty Then
                strItem.sCOD_TRIBUTACAO = "NULL"
            Else
                strItem.sCOD_TRIBUTACAO = "'" & strItem.sCOD_TRIBUTACAO.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_VENDEDOR Is Nothing OrElse strItem.sCOD_VENDEDOR = String.Empty Then
                strItem.sCOD_VENDEDOR = "NULL"
            Else
                strItem.sCOD_VENDEDOR = "'" & strItem.sCOD_VENDEDOR.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_UNIDADE Is Nothing OrElse strItem.sCOD_UNIDADE = String.Empty Then
                strItem.sCOD_UNIDADE = "NULL"
            Else
                strItem.sCOD_UNIDADE = "'" & strItem.sCOD_UNIDADE.Replace("'", "''") & "'"
            End If

            If strItem.sDSC_CLASSIFICACAO Is Nothing OrElse strItem.sDSC_CLASSIFICACAO = String.Empty Then
                strItem.sDSC_CLASSIFICACAO = "NULL"
            Else
                strItem.sDSC_CLASSIFICACAO = "'" & strItem.sDSC_CLASSIFICACAO.Replace("'", "''") & "'"
            End If

            If strItem.sDSC_OPERACAO Is Nothing OrElse strItem.sDSC_OPERACAO = String.Empty Then
                strItem.sDSC_OPERACAO = "NULL"
            Else
                strItem.sDSC_OPERACAO = "'" & strItem.sDSC_OPERACAO.Replace("'", "''") & "'"
            End If

            If strItem.sDSC_PRODUTO Is Nothing OrElse strItem.sDSC_PRODUTO = String.Empty Then
                strItem.sDSC_PRODUTO = "NULL"
            Else
                strItem.sDSC_PRODUTO = "'" & strItem.sDSC_PRODUTO.Replace("'", "''") & "'"
            End If

            ' Dates travel as plain quoted text, with no conversion here, so sDTA_DURACAO must
            ' already be in a form SQL Server can parse; an empty value becomes NULL.
            If strItem.sDTA_DURACAO Is Nothing OrElse strItem.sDTA_DURACAO = String.Empty Then
                strItem.sDTA_DURACAO = "NULL"
            Else
                strItem.sDTA_DURACAO = "'" & strItem.sDTA_DURACAO.Replace("'", "''") & "'"
            End If

            ' FLG_CGCPF and NRO_CGCPF further below are handled independently, so one can be NULL
            ' while the other holds a value.
            If strItem.sFLG_CGCPF Is Nothing OrElse strItem.sFLG_CGCPF = String.Empty Then
                strItem.sFLG_CGCPF = "NULL"
            Else
                strItem.sFLG_CGCPF = "'" & strItem.sFLG_CGCPF.Replace("'", "''") & "'"
            End If

            If strItem.sFLG_COFINS Is Nothing OrElse strItem.sFLG_COFINS = String.Empty Then
                strItem.sFLG_COFINS = "NULL"
            Else
                strItem.sFLG_COFINS = "'" & strItem.sFLG_COFINS.Replace("'", "''") & "'"
            End If

            If strItem.sFLG_CONTROLE Is Nothing OrElse strItem.sFLG_CONTROLE = String.Empty Then
                strItem.sFLG_CONTROLE = "NULL"
            Else
                strItem.sFLG_CONTROLE = "'" & strItem.sFLG_CONTROLE.Replace("'", "''") & "'"
            End If

            ' FLG_KIT is copied as-is into the row; the optional kit argument of this method plays
            ' no part in what is written.
            If strItem.sFLG_KIT Is Nothing OrElse strItem.sFLG_KIT = String.Empty Then
                strItem.sFLG_KIT = "NULL"
            Else
                strItem.sFLG_KIT = "'" & strItem.sFLG_KIT.Replace("'", "''") & "'"
            End If

            'flg movimento
            If strItem.sFLG_MOVIMENTACAO Is Nothing OrElse strItem.sFLG_MOVIMENTACAO = String.Empty Then
                strItem.sFLG_MOVIMENTACAO = "NULL"
            Else
                strItem.sFLG_MOVIMENTACAO = "'" & strItem.sFLG_MOVIMENTACAO.Replace("'", "''") & "'"
            End If
            'flg operacao
            If strItem.sFLG_OPERACAO Is Nothing OrElse strItem.sFLG_OPERACAO = String.Empty Then
                strItem.sFLG_OPERACAO = "NULL"
            Else
                strItem.sFLG_OPERACAO = "'" & strItem.sFLG_OPERACAO.Replace("'", "''") & "'"
            End If

            If strItem.sFLG_PIS Is Nothing OrElse strItem.sFLG_PIS = String.Empty Then
                strItem.sFLG_PIS = "NULL"
            Else
                strItem.sFLG_PIS = "'" & strItem.sFLG_PIS.Replace("'", "''") & "'"
            End If

            If strItem.sFLG_PREMIO Is Nothing OrElse strItem.sFLG_PREMIO = String.Empty Then
                strItem.sFLG_PREMIO = "NULL"
            Else
                strItem.sFLG_PREMIO = "'" & strItem.sFLG_PREMIO.Replace("'", "''") & "'"
            End If

            If strItem.sFLG_PRIMEIRO Is Nothing OrElse strItem.sFLG_PRIMEIRO = String.Empty Then
                strItem.sFLG_PRIMEIRO = "NULL"
            Else
                strItem.sFLG_PRIMEIRO = "'" & strItem.sFLG_PRIMEIRO.Replace("'", "''") & "'"
            End If

            If strItem.sFLG_TROCA Is Nothing OrElse strItem.sFLG_TROCA = String.Empty Then
                strItem.sFLG_TROCA = "NULL"
            Else
                strItem.sFLG_TROCA = "'" & strItem.sFLG_TROCA.Replace("'", "''") & "'"
            End If

            If strItem.sIDE_MAQUINA Is Nothing OrElse strItem.sIDE_MAQUINA = String.Empty Then
                strItem.sIDE_MAQUINA = "NULL"
            Else
                strItem.sIDE_MAQUINA = "'" & strItem.sIDE_MAQUINA.Replace("'", "''") & "'"
            End If

            If strItem.sIDE_SEQFIS Is Nothing OrElse strItem.sIDE_SEQFIS = String.Empty Then
                strItem.sIDE_SEQFIS = "NULL"
            Else
                strItem.sIDE_SEQFIS = "'" & strItem.sIDE_SEQFIS.Replace("'", "''") & "'"
            End If

            ' The CFOP number is sent as a quoted string, not as a numeric literal, like every
            ' other text field in this list.
            If strItem.sNRO_CFOP Is Nothing OrElse strItem.sNRO_CFOP = String.Empty Then
                strItem.sNRO_CFOP = "NULL"
            Else
                strItem.sNRO_CFOP = "'" & strItem.sNRO_CFOP.Replace("'", "''") & "'"
            End If

            If strItem.sNRO_CGCPF Is Nothing OrElse strItem.sNRO_CGCPF = String.Empty Then
                strItem.sNRO_CGCPF = "NULL"
            Else
                strItem.sNRO_CGCPF = "'" & strItem.sNRO_CGCPF.Replace("'", "''") & "'"
            End If

            If strItem.sNRO_CRM Is Nothing OrElse strItem.sNRO_CRM = String.Empty Then
                strItem.sNRO_CRM = "NULL"
            Else
                strItem.sNRO_CRM = "'" & strItem.sNRO_CRM.Replace("'", "''") & "'"
            End If

            If strItem.sNRO_LOTE Is Nothing OrElse strItem.sNRO_LOTE = String.Empty Then
                strItem.sNRO_LOTE = "NULL"
            Else
                strItem.sNRO_LOTE = "'" & strItem.sNRO_LOTE.Replace("'", "''") & "'"
            End If

            If strItem.sSTS_ITEM_MOVIMENTACAO Is Nothing OrElse strItem.sSTS_ITEM_MOVIMENTACAO = String.Empty Then
                strItem.sSTS_ITEM_MOVIMENTACAO = "NULL"
            Else
                strItem.sSTS_ITEM_MOVIMENTACAO = "'" & strItem.sSTS_ITEM_MOVIMENTACAO.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_ENDERECO_PRODUTO Is Nothing OrElse strItem.sCOD_ENDERECO_PRODUTO = String.Empty Then
                strItem.sCOD_ENDERECO_PRODUTO = "NULL"
            Else
                strItem.sCOD_ENDERECO_PRODUTO = "'" & strItem.sCOD_ENDERECO_PRODUTO.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_LINHA_PRODUTO Is Nothing OrElse strItem.sCOD_LINHA_PRODUTO = String.Empty Then
                strItem.sCOD_LINHA_PRODUTO = "NULL"
            Else
                strItem.sCOD_LINHA_PRODUTO = "'" & strItem.sCOD_LINHA_PRODUTO.Replace("'", "''") & "'"
            End If

            If strItem.sCOD_PROMOCAO Is Nothing OrElse strItem.sCOD_PROMOCAO = String.Empty Then
                strItem.sCOD_PROMOCAO = "NULL"
            Else
                strItem.sCOD_PROMOCAO = "'" & strItem.sCOD_PROMOCAO.Replace("'", "''") & "'"
            End If

            ' COD_LOJA, NRO_MOVIMENTACAO and DTA_MOVIMENTACAO are the first values in the VALUES
            ' list; like all other text fields, they become NULL when empty rather than causing an
            ' error here.
            If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then
                strItem.sCOD_LOJA = "NULL"
            Else
                strItem.sCOD_LOJA = "'" & strItem.sCOD_LOJA.Replace("'", "''") & "'"
            End If

            If strItem.sNRO_MOVIMENTACAO Is Nothing OrElse strItem.sNRO_MOVIMENTACAO = String.Empty Then
                strItem.sNRO_MOVIMENTACAO = "NULL"
            Else
                strItem.sNRO_MOVIMENTACAO = "'" & strItem.sNRO_MOVIMENTACAO.Replace("'", "''") & "'"
            End If

            ' Last field rewrite; from here on every s-prefixed field of strItem holds finished
            ' SQL text, either NULL or a quoted literal, ready to be joined.
            If strItem.sDTA_MOVIMENTACAO Is Nothing OrElse strItem.sDTA_MOVIMENTACAO = String.Empty Then
                strItem.sDTA_MOVIMENTACAO = "NULL"
            Else
                strItem.sDTA_MOVIMENTACAO = "'" & strItem.sDTA_MOVIMENTACAO.Replace("'", "''") & "'"
            End If


            'COMANDO DE INSERT 
            sQTDOriginal = "0"
            ' The VALUES list must follow the column list position by position, so adding or
            ' moving a column means changing both in step. Decimal fields use the current
            ' culture's ToString, and the comma is then replaced by a dot, e.g. 12.5 shown as
            ' "12,5" under pt-BR becomes 12.5 in SQL. iDIA_DURACAO is joined as a raw integer.
            ' DTA_ULT_ALTERACAO takes the server clock through GETDATE(), and the vbCrLf breaks
            ' only lay the text out.
            insert = "   INSERT INTO TB_ITENS_MOVIMENTACAO(" & vbCrLf &
            "     COD_LOJA," & vbCrLf &
            "     COD_PRODUTO," & vbCrLf &
            "     NRO_MOVIMENTACAO," & vbCrLf &
            "     FLG_MOVIMENTACAO," & vbCrLf &
            "     DTA_MOVIMENTACAO," & vbCrLf &
            "     IDE_SEQFIS, " & vbCrLf &
            "     DSC_PRODUTO," & vbCrLf &
            "     PER_DESC_1," & vbCrLf &
            "     PER_DESC_2," & vbCrLf &
            "     PER_DESC_3," & vbCrLf &
            "     VLR_DESC_1," & vbCrLf &
            "     VLR_DESC_2," & vbCrLf &
            "     VLR_DESC_3," & vbCrLf &
            "     VLR_DESC_CAIXA, " & vbCrLf &
            "     VLR_DESC_TOTAL," & vbCrLf &
            "     COD_VENDEDOR," & vbCrLf &
            "     VLR_ITEM," & vbCrLf &
            "     VLR_LIQUIDO," & vbCrLf &
            "     QTD_ESTOQUE," & vbCrLf &
            "     QTD_ESTOQUE_ANTERIOR," & vbCrLf &
            "     NRO_CRM," & vbCrLf &
            "     COD_OCORRENCIA_ESTOQUE," & vbCrLf &
            "     FLG_PREMIO," & vbCrLf &
            "     STS_ITEM_MOVIMENTACAO," & vbCrLf &
            "     DIA_DURACAO," & vbCrLf &
            "     DTA_DURACAO," & vbCrLf &
            "     IDE_MAQUINA," & vbCrLf &
            "     VLR_PMU," & vbCrLf &
            "     VLR_COMPRA," & vbCrLf &
            "     QTD_EMBALAGEM," & vbCrLf &
            "     DSC_CLASSIFICACAO," & vbCrLf &
            "     NRO_CFOP," & vbCrLf &
            "     VLR_IPI," & vbCrLf &
            "     COD_TRIBUTACAO," & vbCrLf &
            "     COD_UNIDADE," & vbCrLf &
            "     COD_SITUACAO," & vbCrLf &
            "     PER_TRIBUTACAO," & vbCrLf &
            "     PER_SITUACAO," & vbCrLf &
            "     VLR_ICMS," & vbCrLf &
            "     COD_MVA," & vbCrLf &
            "     VLR_MVA," & vbCrLf &
            "     NRO_CGCPF," & vbCrLf &
            "     QTD_ATENDIDO," & vbCrLf &
            "     QTD_PEDIDO," & vbCrLf &
            "     QTD_RECEBIDO," & vbCrLf &
            "     COD_ORIGEM," & vbCrLf &
            "     FLG_CGCPF," & vbCrLf &
            "     DSC_OPERACAO," & vbCrLf &
            "     COD_PIS," & vbCrLf &
            "     FLG_PIS," & vbCrLf &
            "     COD_COFINS," & vbCrLf &
            "     FLG_COFINS," & vbCrLf &
            "     FLG_OPERACAO," & vbCrLf &
            "     VLR_BASE," & vbCrLf &
            "     VLR_SUBSTITUICAO," & vbCrLf &
            "     FLG_CONTROLE," & vbCrLf &
            "     NRO_LOTE," & vbCrLf &
            "     DTA_ULT_ALTERACAO," & vbCrLf &
            "     COD_ADMINISTRADOR," & vbCrLf &
            "     FLG_KIT," & vbCrLf &
            "     VLR_TROCA," & vbCrLf &
            "     CURVA_ABCQ," & vbCrLf &
            "     CURVA_ABCV," & vbCrLf &
            "     CURVA_RANKQ," & vbCrLf &
            "     CURVA_RANKV," & vbCrLf &
            "     FLG_TROCA," & vbCrLf &
            "     COD_PROMOCAO," & vbCrLf &
            "     COD_LINHA_PRODUTO," & vbCrLf &
            "     COD_ENDERECO_PRODUTO, " & vbCrLf &
            "     VLR_FRETE, " & vbCrLf &
            "     VLR_OUTROS, " & vbCrLf &
            "     VLR_DESPESAS)" & vbCrLf &
            "  VALUES(" & vbCrLf &
            "     " & strItem.sCOD_LOJA & ", " & vbCrLf &
            "     " & strItem.sCOD_PRODUTO & "," & vbCrLf &
            "     " & strItem.sNRO_MOVIMENTACAO & ",     " & strItem.sFLG_MOVIMENTACAO & "," & vbCrLf &
            "     " & strItem.sDTA_MOVIMENTACAO & ",      " & strItem.sIDE_SEQFIS & ", " & vbCrLf &
            "     " & strItem.sDSC_PRODUTO & ", " & vbCrLf &
            "     " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.sCOD_VENDEDOR & "," & vbCrLf &
            "     " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & sQTDOriginal & "," & vbCrLf &
            "     " & sQTDOriginal & ", " & vbCrLf &
            "     " & strItem.sNRO_CRM & ", " & vbCrLf &
            "     " & strItem.sCOD_OCORRENCIA_ESTOQUE & ", " & vbCrLf &
            "     " & strItem.sFLG_PREMIO & ", " & vbCrLf &
            "     " & strItem.sSTS_ITEM_MOVIMENTACAO & ", " & vbCrLf &
            "     " & strItem.iDIA_DURACAO & ", " & vbCrLf &
            "     " & strItem.sDTA_DURACAO & ", " & vbCrLf &
            "     " & strItem.sIDE_MAQUINA & ", " & vbCrLf &
            "     " & strItem.dVLR_PMU.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_COMPRA.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & "," & vbCrLf &
            "     " & strItem.sDSC_CLASSIFICACAO & ", " & vbCrLf &
            "     " & strItem.sNRO_CFOP & ", " & vbCrLf &
            "     " & strItem.dVLR_IPI.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.sCOD_TRIBUTACAO & ", " & vbCrLf &
            "     " & strItem.sCOD_UNIDADE & "," & vbCrLf &
            "     " & strItem.sCOD_SITUACAO & "," & vbCrLf &
            "     " & strItem.dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dPER_SITUACAO.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_ICMS.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.sCOD_MVA & ", " & vbCrLf &
            "     " & strItem.dVLR_MVA.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.sNRO_CGCPF & ", " & vbCrLf &
            "     " & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dQTD_RECEBIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.sCOD_ORIGEM & ", " & vbCrLf &
            "     " & strItem.sFLG_CGCPF & ", " & vbCrLf &
            "     " & strItem.sDSC_OPERACAO & ", " & vbCrLf &
            "     " & strItem.sCOD_PIS & ", " & vbCrLf &
            "     " & strItem.sFLG_PIS & ", " & vbCrLf &
            "     " & strItem.sCOD_COFINS & ", " & vbCrLf &
            "     " & strItem.sFLG_COFINS & ", " & vbCrLf &
            "     " & strItem.sFLG_OPERACAO & ", " & vbCrLf &
            "     " & strItem.dVLR_BASE.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.sFLG_CONTROLE & ", " & vbCrLf &
            "     " & strItem.sNRO_LOTE & "," & vbCrLf &
            "     GETDATE(), " & vbCrLf &
            "     " & strItem.sCOD_ADMINISTRADOR & ", " & vbCrLf &
            "     " & strItem.sFLG_KIT & ", " & vbCrLf &
            "     " & strItem.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.sCURVA_ABCQ & ", " & vbCrLf &
            "     " & strItem.sCURVA_ABCV & ", " & vbCrLf &
            "     " & strItem.sCURVA_RANKQ & ", " & vbCrLf &
            "     " & strItem.sCURVA_RANKV & "," & vbCrLf &
            "     " & strItem.sFLG_TROCA & "," & vbCrLf &
            "     " & strItem.sCOD_PROMOCAO & "," & vbCrLf &
            "     " & strItem.sCOD_LINHA_PRODUTO & "," & vbCrLf &
            "     " & strItem.sCOD_ENDERECO_PRODUTO & ", " & vbCrLf &
            "     " & strItem.dVLR_FRETE.ToString.Replace(",", ".") & ", " & vbCrLf &
            "     " & strItem.dVLR_OUTROS.ToString.Replace(",", ".") & "," & vbCrLf &
            "     " & strItem.dVLR_DESPESAS.ToString.Replace(",", ".") & ")" & vbCrLf


            'setado variável para retornar
        Catch ex As Exception
            ' An empty string is the only failure signal this method gives; the exception itself
            ' is dropped.
            insert = String.Empty
        End Try

        ' The return value is set by assigning to the function name, which covers both the built
        ' command and the empty string from the Catch.
        InsertItemMovimentacao2 = insert
    End Function

    ''' <summary>
    ''' Monta o comando de insert de pagamento
    ''' </summary>
    ''' <param name="sCodMeioPgt"></param>
    ''' <param name="sStsPagamento"></param>
    ''' <param name="iSeqFis"></param>
    ''' <param name="dVlrPagamento"></param>
    ''' <param name="sCodRelac"></param>
    ''' <param name="sFlgRelac"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function InsertPagamento(sCodMeioPgt As String, sStsPagamento As String, iSeqFis As Integer, dVlrPagamento As String, sCodRelac As String, sFlgRelac As String) As String

        'VARIAVEIS
        Dim sInsert As String

        ' Inside this block, FormatarValorSql on dVlrPagamento is the step that can throw on a
        ' badly formed amount; the quote doubling on the other arguments only rewrites text.
        Try

            '***************************************************************************
            'CRIA O COMANDO METODO DE INSERT
            '***************************************************************************
            sInsert = "  INSERT INTO TB_PAGAMENTOS (" & vbCrLf &
                         "        NRO_PAGAMENTO," & vbCrLf &
                         "        COD_LOJA," & vbCrLf &
                         "        DTA_HRA_MOVIMENTACAO," & vbCrLf &
                         "        IDE_SEQFIS,  " & vbCrLf &
                         "        COD_MEIO_PAGAMENTO, " & vbCrLf &
                         "        COD_CLIENTE," & vbCrLf &
                         "        COD_CONSUMIDOR," & vbCrLf &
                         "        VLR_PAGAMENTO," & vbCrLf &
                         "        QTD_PARCELAS," & vbCrLf &
                         "        COD_USUARIO_SISTEMA," & vbCrLf &
                         "        STS_PAGAMENTO, " & vbCrLf &
                         "        COD_RELACIONADO, " & vbCrLf &
                         "        FLG_RELACIONADO " & vbCrLf &
                         "     ) VALUES (" & vbCrLf &
                         "        @NROVENDA," & vbCrLf &
                         "        @CODLOJA," & vbCrLf &
                         "        @DTAHRAVENDA," & vbCrLf &
                         "        '" & iSeqFis & "'," & vbCrLf &
                         "        '" & Replace(sCodMeioPgt, "'", "''") & "', " & vbCrLf &
                         "        @CODCLIENTE, " & vbCrLf &
                         "        @CODCONSUMIDOR, " & vbCrLf &
                         "        " & FormatarValorSql(dVlrPagamento) & ", " & vbCrLf &
                         "        @QTDPARCELAS, " & vbCrLf &
                         "        @CODUSUARIOSISTEMA, " & vbCrLf &
                         "        '" & Replace(sStsPagamento, "'", "''") & "', " & vbCrLf &
                         "        '" & Replace(sCodRelac, "'", "''") & "', " & vbCrLf &
                         "        '" & Replace(sFlgRelac, "'", "''") & "')" & vbCrLf

            'retorno sucesso 
        Catch ex As Exception
            ' A bad amount (see FormatarValorSql) ends here, and the caller receives an empty
            ' command instead of one with an invalid VALUES list.
            sInsert = String.Empty

        End Try

        ' The returned text still contains @NROVENDA, @CODLOJA, @DTAHRAVENDA, @CODCLIENTE,
        ' @CODCONSUMIDOR, @QTDPARCELAS and @CODUSUARIOSISTEMA, so it only runs once a command has
        ' those parameters bound.
        InsertPagamento = sInsert 'retorno método
    End Function

    ''' <summary>
    ''' Takes the payment method, related code and flag from the DataRow instead of arguments, and
    ''' adds five TEF columns read from the same row. A DBNull cell becomes '' through ToString, so
    ''' missing TEF data is stored as empty text, not NULL. The same seven @ placeholders as the
    ''' overload above must be bound by the caller. Only the status, fiscal sequence and amount come
    ''' from separate arguments.
    ''' </summary>
    Public Shared Function InsertPagamento(drPagamento As DataRow, sStsPagamento As String, iSeqFis As Integer, dVlrPagamento As String) As String

        'VARIAVEIS
        Dim sInsert As String = ""
        ' sInsert starts as "" so the return value is defined even if the Catch is skipped in some
        ' unforeseen path; on failure it is reset to empty anyway.
        Try

            '***************************************************************************
            'CRIA O COMANDO METODO DE INSERT
            '***************************************************************************
            sInsert = "  INSERT INTO TB_PAGAMENTOS (" & vbCrLf &
                         "        NRO_PAGAMENTO," & vbCrLf &
                         "        COD_LOJA," & vbCrLf &
                         "        DTA_HRA_MOVIMENTACAO," & vbCrLf &
                         "        IDE_SEQFIS,  " & vbCrLf &
                         "        COD_MEIO_PAGAMENTO, " & vbCrLf &
                         "        COD_CLIENTE," & vbCrLf &
                         "        COD_CONSUMIDOR," & vbCrLf &
                         "        VLR_PAGAMENTO," & vbCrLf &
                         "        QTD_PARCELAS," & vbCrLf &
                         "        COD_USUARIO_SISTEMA," & vbCrLf &
                         "        STS_PAGAMENTO, " & vbCrLf &
                         "        COD_RELACIONADO, " & vbCrLf &
                         "        FLG_RELACIONADO, " & vbCrLf &
                         "        TEF_COD_TEF, " & vbCrLf &
                         "        TEF_NOME_PRODUTO, " & vbCrLf &
                         "        TEF_NRO_NSU, " & vbCrLf &
                         "        TEF_FINALIZACAO, " & vbCrLf &
                         "        TEF_NRO_AUTORIZACAO " & vbCrLf &
                         "     ) VALUES (" & vbCrLf &
                         "        @NROVENDA," & vbCrLf &
                         "        @CODLOJA," & vbCrLf &
                         "        @DTAHRAVENDA," & vbCrLf &
                         "        '" & iSeqFis & "'," & vbCrLf &
                         "        '" & drPagamento("COD_MEIO_PAGAMENTO").ToString.Replace("'", "''") & "', " & vbCrLf &
                         "        @CODCLIENTE, " & vbCrLf &
                         "        @CODCONSUMIDOR, " & vbCrLf &
                         "        " & FormatarValorSql(dVlrPagamento) & ", " & vbCrLf &
                         "        @QTDPARCELAS, " & vbCrLf &
                         "        @CODUSUARIOSISTEMA, " & vbCrLf &
                         "        '" & Replace(sStsPagamento, "'", "''") & "', " & vbCrLf &
                         "        '" & drPagamento("COD_RELACIONADO").ToString.Replace("'", "''") & "', " & vbCrLf &
                         "        '" & drPagamento("FLG_RELACIONADO").ToString.Replace("'", "''") & "', " & vbCrLf &
                         "        '" & drPagamento("TEF_COD_TEF").ToString.Replace("'", "''") & "', " & vbCrLf &
                         "        '" & drPagamento("TEF_NOME_PRODUTO").ToString.Replace("'", "''") & "', " & vbCrLf &
                         "        '" & drPagamento("TEF_NRO_NSU").ToString.Replace("'", "''") & "', " & vbCrLf &
                         "        '" & drPagamento("TEF_FINALIZACAO").ToString.Replace("'", "''") & "', " & vbCrLf &
                         "        '" & drPagamento("TEF_NRO_AUTORIZACAO").ToString.Replace("'", "''") & "' " & vbCrLf &
                       ")" & vbCrLf


            'retorno sucesso 
        Catch ex As Exception
            ' Besides a bad amount, a column name missing from the DataRow's table makes the
            ' indexer throw, which also leads here and produces an empty command.
            sInsert = String.Empty

        End Try

        ' As with the other overload, the returned text still needs the @ parameters bound before
        ' execution.
        InsertPagamento = sInsert 'retorno método
    End Function


    ''' <summary>
    ''' Writes the sale number, store code, sale date, fiscal sequence, payment method, amount,
    ''' user, status and related code and flag straight into the text, so the result can run with no
    ''' parameters bound. COD_CLIENTE, COD_CONSUMIDOR and QTD_PARCELAS are always written as the
    ''' empty literal ''. sDtVenda is sent as quoted text and must already be in a format the server
    ''' parses.
    ''' </summary>
    Public Shared Function InsertPagamento2(sCodMeioPgt As String, sStsPagamento As String, iSeqFis As Integer, dVlrPagamento As String, sCodRelac As String, sFlgRelac As String,
                                            sVenda As String, sCodLoja As String, sDtVenda As String, sUsuario As String) As String

        'VARIAVEIS
        Dim sInsert As String

        ' As in the other payment builders, FormatarValorSql on the amount is the step that can
        ' fail and send control to the Catch.
        Try

            '***************************************************************************
            'CRIA O COMANDO METODO DE INSERT
            '***************************************************************************
            sInsert = "  INSERT INTO TB_PAGAMENTOS (" & vbCrLf &
                         "        NRO_PAGAMENTO," & vbCrLf &
                         "        COD_LOJA," & vbCrLf &
                         "        DTA_HRA_MOVIMENTACAO," & vbCrLf &
                         "        IDE_SEQFIS,  " & vbCrLf &
                         "        COD_MEIO_PAGAMENTO, " & vbCrLf &
                         "        COD_CLIENTE," & vbCrLf &
                         "        COD_CONSUMIDOR," & vbCrLf &
                         "        VLR_PAGAMENTO," & vbCrLf &
                         "        QTD_PARCELAS," & vbCrLf &
                         "        COD_USUARIO_SISTEMA," & vbCrLf &
                         "        STS_PAGAMENTO, " & vbCrLf &
                         "        COD_RELACIONADO, " & vbCrLf &
                         "        FLG_RELACIONADO " & vbCrLf &
                         "     ) VALUES (" & vbCrLf &
                         "        '" & Replace(sVenda, "'", "''") & "'," & vbCrLf &
                         "        '" & Replace(sCodLoja, "'", "''") & "'," & vbCrLf &
                         "        '" & Replace(sDtVenda, "'", "''") & "'," & vbCrLf &
                         "        '" & iSeqFis & "'," & vbCrLf &
                         "        '" & Replace(sCodMeioPgt, "'", "''") & "', " & vbCrLf &
                         "        '', " & vbCrLf &
                         "        '', " & vbCrLf &
                         "        " & FormatarValorSql(dVlrPagamento) & ", " & vbCrLf &
                         "        '', " & vbCrLf &
                         "        '" & Replace(sUsuario, "'", "''") & "', " & vbCrLf &
                         "        '" & Replace(sStsPagamento, "'", "''") & "', " & vbCrLf &
                         "        '" & Replace(sCodRelac, "'", "''") & "', " & vbCrLf &
                         "        '" & Replace(sFlgRelac, "'", "''") & "')" & vbCrLf


            'retorno sucesso 
        Catch ex As Exception
            ' Returning empty rather than rethrowing means the caller only learns of the failure
            ' by testing the result's length.
            sInsert = String.Empty

        End Try

        ' The result here holds no @ placeholders, unlike the two InsertPagamento overloads, so it
        ' must not be bound as if it had them.
        InsertPagamento2 = sInsert 'retorno método
    End Function

    ''' <summary>
    ''' Turns a typed amount into invariant dot-decimal text for SQL. It first replaces every comma
    ''' with a dot, then parses with the invariant culture and Float style, then prints back with
    ''' the invariant culture. "15,90" and "15.90" both give 15.90, and decimal keeps the scale, so
    ''' "10,00" stays 10.00. Float allows a sign, surrounding spaces and an exponent ("1E3" gives
    ''' 1000) but no thousands separators. "1.234,56" turns into "1.234.56" and throws
    ''' FormatException; Nothing throws on Replace. The calling builders catch both and return
    ''' empty.
    ''' </summary>
    Private Shared Function FormatarValorSql(sValor As String) As String
        ' Passing the invariant culture on both Parse and ToString makes the output independent of
        ' the machine's regional settings, so the amount always reaches SQL with a dot as decimal
        ' separator.
        Return Decimal.Parse(sValor.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function


End Class
