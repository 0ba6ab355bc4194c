' Builds one T-SQL batch for a single movement item and returns it as text without running it;
' depending on flags, the batch also adjusts store stock and writes an audit occurrence.
' InsertItensMov first replaces Nothing in the item's text fields. It then decides whether stock
' effects apply and which sign they use. Finally it concatenates three mutually exclusive branches
' keyed on the item's six identifying columns: an insert when the row is absent, a full update
' with restocking when an existing row is being switched to status C, and a price-only update
' otherwise. Text values are escaped through SqlTexto, decimals are written with a dot separator,
' and the result is an empty string when any step throws.
Option Strict Off
Option Explicit On
Imports Auxiliares.Publicas, ClassEstrutura, System.Globalization, Conexao.clsConexao, clseCommerce.clsCupomEstoque, System.IO, Integracao.Estrutura, System.Text, System.Text.RegularExpressions

Partial Public Class ClassCommand


    ''' <summary>
    ''' Returns the batch text for one item. sCodUsuario fills COD_USUARIO of the occurrence rows.
    ''' sCommandLote is appended as raw SQL after the stock step and echoed, with quotes removed, in
    ''' the occurrence text. bWeb picks a relative stock change instead of an absolute value.
    ''' bNBaixa set to True leaves TB_PRODUTO_ESTOQUE untouched. bF6 set to True skips the
    ''' DTA_ULTIMA_VENDA update and the restocking block of the cancellation branch.
    ''' </summary>
    Public Shared Function InsertItensMov(ByVal strItem As TB_ITENS_MOVIMENTACAO, sCodUsuario As String, sCommandLote As String, bF6 As Boolean, ByVal bWeb As Boolean, ByVal bNBaixa As Boolean) As String
        ' Accumulates the whole batch across all three branches; it is the return value and is
        ' reset to empty in the Catch.
        Dim sCommandKit As String
        ' Holds the stock adjustment prefix chosen below, which either adds to or subtracts from
        ' the stored QTA_ESTOQUE, reading a NULL stock as 0.
        Dim sAUX As New String("")
        ' Collects the UPDATE TB_PRODUTO_ESTOQUE head and its SET list for the insert branch; if
        ' it stays empty, the whole stock block is left out.
        Dim sUPDATE As New String("")
        ' Receives the finished IF EXISTS/ELSE stock statement, wrapped with both WHERE clauses,
        ' before it is appended after the INSERT.
        Dim sCommandEstoque As New String("")
        ' Gates every stock side effect of the insert and cancellation branches: occurrence rows,
        ' TB_PRODUTO_ESTOQUE updates, the lote text and the computed QTD_ESTOQUE pair. It is set
        ' to True just below and cleared only for kit items.
        Dim bBloqueia As New Boolean
        bBloqueia = True
        Try
            '/////////////////////////////////////////////////////////////////////////////////////
            'VALIDA.....////////////////////////////////////////////////////////////////////////
            '/////////////////////////////////////////////////////////////////////////////////////
            If strItem.sCOD_ADMINISTRADOR Is Nothing Then
                ' Each text field is turned from Nothing into an empty string before use. This
                ' stops the direct Replace and ToString calls on sDSC_PRODUTO and sCOD_MVA further
                ' down from throwing on Nothing; SqlTexto would cope with Nothing on its own. The
                ' fields of strItem itself are overwritten here.
                strItem.sCOD_ADMINISTRADOR = String.Empty
            End If
            If strItem.sCOD_COFINS Is Nothing Then
                strItem.sCOD_COFINS = String.Empty
            End If
            If strItem.sCOD_LOJA Is Nothing Then
                strItem.sCOD_LOJA = String.Empty
            End If
            If strItem.sCOD_MVA Is Nothing Then
                strItem.sCOD_MVA = String.Empty
            End If
            If strItem.sCOD_OCORRENCIA_ESTOQUE Is Nothing Then
                strItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty
            End If
            If strItem.sCOD_ORIGEM Is Nothing Then
                strItem.sCOD_ORIGEM = String.Empty
            End If
            If strItem.sCOD_PIS Is Nothing Then
                strItem.sCOD_PIS = String.Empty
            End If
            If strItem.sCOD_PRODUTO Is Nothing Then
                strItem.sCOD_PRODUTO = String.Empty
            End If
            If strItem.sCOD_SITUACAO Is Nothing Then
                strItem.sCOD_SITUACAO = String.Empty
            End If
            If strItem.sCOD_TRIBUTACAO Is Nothing Then
                strItem.sCOD_TRIBUTACAO = String.Empty
            End If
            If strItem.sCOD_UNIDADE Is Nothing Then
                strItem.sCOD_UNIDADE = String.Empty
            End If
            If strItem.sCOD_VENDEDOR Is Nothing Then
                strItem.sCOD_VENDEDOR = String.Empty
            End If
            If strItem.sDSC_CLASSIFICACAO Is Nothing Then
                strItem.sDSC_CLASSIFICACAO = String.Empty
            End If
            If strItem.sDSC_OPERACAO Is Nothing Then
                strItem.sDSC_OPERACAO = String.Empty
            End If
            If strItem.sDSC_PRODUTO Is Nothing Then
                strItem.sDSC_PRODUTO = String.Empty
            End If
            ' Quotes are removed rather than doubled because the INSERT writes DSC_PRODUTO without
            ' SqlTexto. For example, Copo 'P' becomes Copo P, so the literal stays closed.
            strItem.sDSC_PRODUTO = strItem.sDSC_PRODUTO.Replace("'", "")
            If strItem.sDTA_DURACAO Is Nothing Then
                strItem.sDTA_DURACAO = String.Empty
            End If
            If strItem.sDTA_MOVIMENTACAO Is Nothing Then
                strItem.sDTA_MOVIMENTACAO = String.Empty
            End If
            If strItem.sDTA_ULT_ALTERACAO Is Nothing Then
                strItem.sDTA_ULT_ALTERACAO = String.Empty
            End If
            If strItem.sFLG_CGCPF Is Nothing Then
                strItem.sFLG_CGCPF = String.Empty
            End If
            If strItem.sFLG_COFINS Is Nothing Then
                strItem.sFLG_COFINS = String.Empty
            End If
            If strItem.sFLG_CONTROLE Is Nothing Then
                strItem.sFLG_CONTROLE = String.Empty
            End If
            If strItem.sFLG_MOVIMENTACAO Is Nothing Then
                strItem.sFLG_MOVIMENTACAO = String.Empty
            End If
            If strItem.sFLG_OPERACAO Is Nothing Then
                strItem.sFLG_OPERACAO = String.Empty
            End If
            If strItem.sFLG_PIS Is Nothing Then
                strItem.sFLG_PIS = String.Empty
            End If
            If strItem.sFLG_PREMIO Is Nothing Then
                strItem.sFLG_PREMIO = String.Empty
            End If
            If strItem.sFLG_PRIMEIRO Is Nothing Then
                strItem.sFLG_PRIMEIRO = String.Empty
            End If
            If strItem.sIDE_MAQUINA Is Nothing Then
                strItem.sIDE_MAQUINA = String.Empty
            End If
            If strItem.sNRO_CFOP Is Nothing Then
                strItem.sNRO_CFOP = String.Empty
            End If
            If strItem.sNRO_CGCPF Is Nothing Then
                strItem.sNRO_CGCPF = String.Empty
            End If
            If strItem.sNRO_CRM Is Nothing Then
                strItem.sNRO_CRM = String.Empty
            End If
            If strItem.sNRO_LOTE Is Nothing Then
                strItem.sNRO_LOTE = String.Empty
            End If
            If strItem.sNRO_MOVIMENTACAO Is Nothing Then
                strItem.sNRO_MOVIMENTACAO = String.Empty
            End If
            If strItem.sSTS_ITEM_MOVIMENTACAO Is Nothing Then
                strItem.sSTS_ITEM_MOVIMENTACAO = String.Empty
            End If
            If strItem.sFLG_KIT Is Nothing Then
                ' An unset kit flag becomes N rather than empty, so it is stored as N and the kit
                ' test below treats the item as a non-kit.
                strItem.sFLG_KIT = "N"
            End If
            If strItem.sCURVA_ABCQ Is Nothing Then
                strItem.sCURVA_ABCQ = String.Empty
            End If
            If strItem.sCURVA_ABCV Is Nothing Then
                strItem.sCURVA_ABCV = String.Empty
            End If
            If strItem.sCURVA_RANKQ Is Nothing Then
                strItem.sCURVA_RANKQ = String.Empty
            End If
            If strItem.sCURVA_RANKV Is Nothing Then
                strItem.sCURVA_RANKV = String.Empty
            End If
            If strItem.sCOD_ENDERECO Is Nothing Then
                strItem.sCOD_ENDERECO = String.Empty
            End If
            If strItem.sCOD_LINHA_PRODUTO Is Nothing Then
                strItem.sCOD_LINHA_PRODUTO = String.Empty
            End If
            If strItem.sCOD_PROMOCAO Is Nothing Then
                strItem.sCOD_PROMOCAO = String.Empty
            End If
            If strItem.sFLG_TROCA Is Nothing Then
                strItem.sFLG_TROCA = String.Empty
            End If
            '/////////////////////////////////////////////////////////////////////////////////////

            If strItem.sFLG_KIT = "S" Then
                ' Kit items lose all stock effects when drEmpresa's FLG_KIT column is N. The item
                ' row is still inserted or updated, but no occurrence, stock update or lote text
                ' is added in the insert or cancellation branch, and QTD_ESTOQUE is stored as
                ' given.
                If drEmpresa.Item("FLG_KIT") = "N" Then
                    bBloqueia = False
                End If
            End If

            ' Entries (FLG_OPERACAO E) and items with status D or C add the ordered quantity back
            ' to stock; everything else subtracts it. ISNULL makes a missing stock count as 0, so
            ' with NULL stock and QTD_PEDIDO 2 a sale yields -2. Only the web path uses this
            ' prefix.
            If strItem.sFLG_OPERACAO = "E" Or (strItem.sSTS_ITEM_MOVIMENTACAO = "D") Or strItem.sSTS_ITEM_MOVIMENTACAO = "C" Then
                sAUX = "ISNULL(QTA_ESTOQUE,0) + "
            Else
                sAUX = "ISNULL(QTA_ESTOQUE,0) - "
            End If

            ' Opens the insert branch. It runs only when no item row exists with the same store,
            ' product, movement number, date, movement flag and IDE_SEQFIS, so running the same
            ' batch twice does not duplicate the row. The same six columns identify the row in
            ' every later branch.
            sCommandKit = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO (NOLOCK)  " & vbCrLf & " WHERE  " & vbCrLf & " NRO_MOVIMENTACAO = '" & SqlTexto(strItem.sNRO_MOVIMENTACAO) & "' AND  " & vbCrLf & " DTA_MOVIMENTACAO = '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' AND  " & vbCrLf & " COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND  " & vbCrLf & " IDE_SEQFIS = " & strItem.iIDE_SEQFIS & " AND  " & vbCrLf & " FLG_MOVIMENTACAO = '" & SqlTexto(strItem.sFLG_MOVIMENTACAO) & "' AND  " & vbCrLf & " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "') " & vbCrLf & " BEGIN " & vbCrLf
            ' The column list and VALUES must stay in the same order. The QTD_ESTOQUE and
            ' QTD_ESTOQUE_ANTERIOR values are spliced in after VLR_LIQUIDO by the branch that
            ' follows, so a new column needs matching edits in both halves. Decimal ToString uses
            ' the current culture; under a comma culture 3,5 is printed and Replace turns it into
            ' 3.5 for SQL.
            sCommandKit += "INSERT INTO TB_ITENS_MOVIMENTACAO( " & vbCrLf & _
              " COD_LOJA, " & vbCrLf & _
              " COD_PRODUTO, " & vbCrLf & _
              " NRO_MOVIMENTACAO, " & vbCrLf & _
              " FLG_MOVIMENTACAO, " & vbCrLf & _
              " DTA_MOVIMENTACAO, " & vbCrLf & _
              " IDE_SEQFIS, " & vbCrLf & _
              " DSC_PRODUTO, " & vbCrLf & _
              " PER_DESC_1, " & vbCrLf & _
              " PER_DESC_2, " & vbCrLf & _
              " PER_DESC_3, " & vbCrLf & _
              " VLR_DESC_1, " & vbCrLf & _
              " VLR_DESC_2, " & vbCrLf & _
              " VLR_DESC_3, " & vbCrLf & _
              " VLR_DESC_CAIXA, " & vbCrLf & _
              " VLR_DESC_TOTAL, " & vbCrLf & _
              " COD_VENDEDOR, " & vbCrLf & _
              " VLR_ITEM, " & vbCrLf & _
              " VLR_LIQUIDO, " & vbCrLf & _
              " QTD_ESTOQUE, " & vbCrLf & _
              " QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
              " NRO_CRM, " & vbCrLf & _
              " COD_OCORRENCIA_ESTOQUE, " & vbCrLf & _
              " FLG_PREMIO, " & vbCrLf & _
              " STS_ITEM_MOVIMENTACAO, " & vbCrLf & _
              " DIA_DURACAO, " & vbCrLf & _
              " DTA_DURACAO, " & vbCrLf & _
              " IDE_MAQUINA, " & vbCrLf & _
              " VLR_PMU, " & vbCrLf & _
              " VLR_COMPRA, " & vbCrLf & _
              " QTD_EMBALAGEM, " & vbCrLf & _
              " DSC_CLASSIFICACAO, " & vbCrLf & _
              " NRO_CFOP, " & vbCrLf & _
              " VLR_IPI, " & vbCrLf & _
              " COD_TRIBUTACAO, " & vbCrLf & _
              " COD_UNIDADE, " & vbCrLf & _
              " COD_SITUACAO, " & vbCrLf & _
              " PER_TRIBUTACAO, " & vbCrLf & _
              " PER_SITUACAO, " & vbCrLf & _
              " VLR_ICMS, " & vbCrLf & _
              " COD_MVA, " & vbCrLf & _
              " VLR_MVA, " & vbCrLf & _
              " NRO_CGCPF, " & vbCrLf & _
              " QTD_ATENDIDO, " & vbCrLf & _
              " QTD_PEDIDO, " & vbCrLf & _
              " QTD_RECEBIDO, " & vbCrLf & _
              " COD_ORIGEM, " & vbCrLf & _
              " FLG_CGCPF, " & vbCrLf & _
              " DSC_OPERACAO, " & vbCrLf & _
              " COD_PIS, " & vbCrLf & _
              " FLG_PIS, " & vbCrLf & _
              " COD_COFINS, " & vbCrLf & _
              " FLG_COFINS, " & vbCrLf & _
              " FLG_OPERACAO, " & vbCrLf & _
              " VLR_BASE, " & vbCrLf & _
              " VLR_SUBSTITUICAO, " & vbCrLf & _
              " FLG_PRIMEIRO, " & vbCrLf & _
              " FLG_CONTROLE, " & vbCrLf & _
              " NRO_LOTE, " & vbCrLf & _
              " DTA_ULT_ALTERACAO, " & vbCrLf & _
              " COD_ADMINISTRADOR, " & vbCrLf & _
              " VLR_TROCA, " & vbCrLf & _
              " FLG_TROCA, " & vbCrLf & _
              " FLG_KIT, " & " CURVA_ABCQ , " & vbCrLf & _
              " CURVA_ABCV , " & vbCrLf & _
              " CURVA_RANKQ , " & vbCrLf & _
              " CURVA_RANKV, " & vbCrLf & _
              " COD_PROMOCAO, " & vbCrLf & _
              " COD_LINHA_PRODUTO, " & vbCrLf & _
              " COD_ENDERECO_PRODUTO, " & vbCrLf & _
              " VLR_OUTROS, " & vbCrLf & _
              " VLR_FRETE, " & vbCrLf & _
              " VLR_SUBSTITUICAO_RETIDA, " & vbCrLf & _
              " VLR_ICMS_RETIDA, " & vbCrLf & _
              " VLR_ICMS_SUBSTITUTO, " & vbCrLf & _
              " VLR_DESPESAS) " & vbCrLf & _
              " VALUES( " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_LOJA) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_PRODUTO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sNRO_MOVIMENTACAO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_MOVIMENTACAO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "', " & vbCrLf & _
              strItem.iIDE_SEQFIS & ", " & vbCrLf & _
              " '" & strItem.sDSC_PRODUTO & "', " & vbCrLf & _
              strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_VENDEDOR) & "', " & vbCrLf & _
              strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf
            ' QTD_ESTOQUE receives the stock after this movement and QTD_ESTOQUE_ANTERIOR receives
            ' dQTD_ESTOQUE, the stock before it. For blocked kit items both equal dQTD_ESTOQUE.
            If bBloqueia Then
                If bWeb = False Then
                    ' Non-web movements store dQTD_PEDIDO plus dQTD_ESTOQUE whatever the
                    ' operation: with stock 10 and quantity 3 the row gets 13 and 10.
                    sCommandKit += Decimal.Add(strItem.dQTD_PEDIDO, strItem.dQTD_ESTOQUE).ToString.Replace(",", ".") & ", " & vbCrLf & _
                    strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf
                Else
                    ' Web movements that are not entries and not status C or D subtract the
                    ' quantity: stock 10 and quantity 3 give 7 and 10.
                    If strItem.sSTS_ITEM_MOVIMENTACAO <> "C" And strItem.sSTS_ITEM_MOVIMENTACAO <> "D" And strItem.sFLG_OPERACAO <> "E" Then
                        sCommandKit += Decimal.Subtract(strItem.dQTD_ESTOQUE, strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & ", " & vbCrLf & _
                        strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf
                    ElseIf strItem.sSTS_ITEM_MOVIMENTACAO = "D" Or strItem.sFLG_OPERACAO = "E" Then '07-2018
                        ' Web entries, and web items with status D, add the quantity: stock 10 and
                        ' quantity 3 give 13 and 10.
                        sCommandKit += Decimal.Add(strItem.dQTD_ESTOQUE, strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & ", " & vbCrLf & _
                              strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf
                    Else
                        ' The remaining web case, status C without an entry operation, records no
                        ' change: 10 and 10.
                        sCommandKit += strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf & _
                        strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf
                    End If
                End If
            Else
                ' Blocked kit items keep both columns at dQTD_ESTOQUE, matching the absence of any
                ' stock update for them.
                sCommandKit += strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf & _
                        strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf
            End If
            ' Continues VALUES after the quantity pair. DTA_ULT_ALTERACAO takes the server time
            ' from GETDATE() rather than the item's sDTA_ULT_ALTERACAO. The closing parenthesis
            ' follows VLR_DESPESAS with no trailing comma.
            sCommandKit += " '" & SqlTexto(strItem.sNRO_CRM) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_OCORRENCIA_ESTOQUE) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_PREMIO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sSTS_ITEM_MOVIMENTACAO) & "', " & vbCrLf & _
              strItem.iDIA_DURACAO & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sDTA_DURACAO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sIDE_MAQUINA) & "', " & vbCrLf & _
              strItem.dVLR_PMU.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_COMPRA.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sDSC_CLASSIFICACAO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sNRO_CFOP) & "', " & vbCrLf & _
              strItem.dVLR_IPI.ToString.Replace(",", ".") & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_TRIBUTACAO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_UNIDADE) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_SITUACAO) & "', " & vbCrLf & _
              strItem.dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dPER_SITUACAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_ICMS.ToString.Replace(",", ".") & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_MVA) & "', " & vbCrLf & _
              strItem.dVLR_MVA.ToString.Replace(",", ".") & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sNRO_CGCPF) & "', " & vbCrLf & _
              strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dQTD_RECEBIDO.ToString.Replace(",", ".") & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_ORIGEM) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_CGCPF) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sDSC_OPERACAO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_PIS) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_PIS) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_COFINS) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_COFINS) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_OPERACAO) & "', " & vbCrLf & _
              strItem.dVLR_BASE.ToString.Replace(",", ".") & ", " & vbCrLf & _
              strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
              "'" & SqlTexto(strItem.sFLG_PRIMEIRO) & "', " & vbCrLf & _
              "'" & SqlTexto(strItem.sFLG_CONTROLE) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sNRO_LOTE) & "', " & vbCrLf & _
              " GETDATE(), " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_ADMINISTRADOR) & "', " & vbCrLf & _
              strItem.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_TROCA) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sFLG_KIT) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCURVA_ABCQ) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCURVA_ABCV) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCURVA_RANKQ) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCURVA_RANKV) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_PROMOCAO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_LINHA_PRODUTO) & "', " & vbCrLf & _
              " '" & SqlTexto(strItem.sCOD_ENDERECO) & "', " & vbCrLf & _
                strItem.dVLR_OUTROS.ToString.Replace(",", ".") & "," & vbCrLf & _
                strItem.dVLR_FRETE.ToString.Replace(",", ".") & "," & vbCrLf & _
                strItem.dVLR_SUBSTITUICAO_RETIDA.ToString.Replace(",", ".") & "," & vbCrLf & _
                strItem.dVLR_ICMS_RETIDA.ToString.Replace(",", ".") & "," & vbCrLf & _
                strItem.dVLR_ICMS_SUBSTITUTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                strItem.dVLR_DESPESAS.ToString.Replace(",", ".") & _
               ") " & vbCrLf

            ' Stock side effects for a newly inserted row; all of them are skipped for blocked kit
            ' items.
            If bBloqueia Then
                ' Adds an audit row of type U to TB_OCORRENCIA, linked to the product code, for
                ' every status except C. Its text reports dQTD_ESTOQUE and dQTD_ESTOQUE minus
                ' dQTD_PEDIDO (stock 10 and quantity 3 read de 10 Para 7). It also carries the
                ' movement, the status, the lote text with quotes removed so it cannot close the
                ' literal, and F6 and Baixa as True/False, where Baixa shows the negation of
                ' bNBaixa.
                If strItem.sSTS_ITEM_MOVIMENTACAO <> "C" Then
                    'TB_OCORRENCIA
                    sCommandKit += " INSERT INTO TB_OCORRENCIA( " & vbCrLf & _
                    " DSC_OCORRENCIA, " & vbCrLf & _
                    " DTA_OCORRENCIA, " & vbCrLf & _
                    " COD_LOJA, " & vbCrLf & _
                    " COD_TIPO_OCORRENCIA, " & vbCrLf & _
                    " COD_RELACIONADO, " & vbCrLf & _
                    " DTA_ULT_ALTERACAO, " & vbCrLf & _
                    " COD_USUARIO) " & vbCrLf & _
                    " VALUES( " & vbCrLf & _
                    " 'Alterou Estoque Do Produto de " & strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & _
                    " Para " & Decimal.Subtract(strItem.dQTD_ESTOQUE, strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & "  Venda: " & SqlTexto(strItem.sNRO_MOVIMENTACAO) & " Status: " & SqlTexto(strItem.sSTS_ITEM_MOVIMENTACAO) & " Lote: " & sCommandLote.Replace("'", "") & " F6: " & bF6 & " Baixa: " & (Not bNBaixa) & "', " & vbCrLf & _
                    " '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "', " & vbCrLf & _
                    " '" & SqlTexto(strItem.sCOD_LOJA) & "', " & vbCrLf & _
                    " 'U', " & vbCrLf & _
                    " '" & SqlTexto(strItem.sCOD_PRODUTO) & "', " & vbCrLf & _
                    " GETDATE(), " & vbCrLf & _
                    "'" & SqlTexto(sCodUsuario) & "' ) " & vbCrLf

                End If

                'TB_PRODUTO_ESTOQUE
                If bWeb = False Then
                    ' Non-web movements overwrite QTA_ESTOQUE with dQTD_ESTOQUE as given rather
                    ' than applying a difference.
                    sUPDATE += " UPDATE TB_PRODUTO_ESTOQUE SET " & _
                 " QTA_ESTOQUE = " & strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & " "
                Else
                    ' Web movements other than C change stock relative to its stored value using
                    ' the sign in sAUX, for example ISNULL(QTA_ESTOQUE,0) - 3 for a sale of 3.
                    If strItem.sSTS_ITEM_MOVIMENTACAO <> "C" Then
                        sUPDATE &= " UPDATE TB_PRODUTO_ESTOQUE SET " & _
                     " QTA_ESTOQUE = " & sAUX & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & " "
                    Else
                        ' For a web C item only the UPDATE head is started, and only when bF6 is
                        ' False, so that DTA_ULTIMA_VENDA can fill the SET list. With bF6 True,
                        ' sUPDATE stays empty and no stock statement is produced.
                        If bF6 = False Then
                            sUPDATE &= " UPDATE TB_PRODUTO_ESTOQUE SET "
                        End If
                    End If
                End If

                ' An empty sUPDATE means there is nothing to update, so the whole
                ' TB_PRODUTO_ESTOQUE block is omitted.
                If sUPDATE <> String.Empty Then
                    If bF6 = False Then

                        ' A comma is needed only when a QTA_ESTOQUE assignment already exists. The
                        ' bare web C head has no '=', so DTA_ULTIMA_VENDA becomes its first and
                        ' only assignment.
                        If sUPDATE.IndexOf("=") >= 0 Then
                            sUPDATE &= " , "
                        End If

                        ' Keeps the later of the stored date and the movement date. When
                        ' DTA_ULTIMA_VENDA is NULL, the comparison is unknown, so CASE falls to
                        ' ELSE and stores the movement date.
                        sUPDATE &= " DTA_ULTIMA_VENDA = (CASE WHEN '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' < DTA_ULTIMA_VENDA" & " THEN DTA_ULTIMA_VENDA ELSE '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' END) "
                    End If

                    ' With bNBaixa True, the prepared update is discarded and stock stays as it
                    ' was, though the lote text below is still appended.
                    If bNBaixa = False Then
                        ' The update targets this store's row for the product when that row
                        ' exists. Otherwise the ELSE part treats sCOD_PRODUTO as an alternative
                        ' code and resolves the main code through TB_CODIGO_ALTERNATIVO. If that
                        ' lookup finds nothing, the WHERE compares with NULL and no row changes.
                        ' Both parts reuse the same sUPDATE text.
                        sCommandEstoque = " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' AND COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "') " & vbCrLf & " BEGIN " & vbCrLf & sUPDATE & vbCrLf & _
                                    " WHERE " & _
                                       " COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND " & _
                                       " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' " & vbCrLf & " END " & vbCrLf
                        sCommandEstoque &= " ELSE " & vbCrLf & " BEGIN " & vbCrLf & sUPDATE & vbCrLf _
                                    & " WHERE " & _
                                       " COD_PRODUTO = (SELECT TOP 1 COD_PRODUTO FROM TB_CODIGO_ALTERNATIVO WHERE COD_ALTERNATIVO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "') AND " & _
                                       " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' " & vbCrLf & " END " & vbCrLf

                        ' The stock statement sits inside the same BEGIN...END as the INSERT, so
                        ' it runs only when the row was actually new.
                        sCommandKit = sCommandKit & sCommandEstoque & vbCrLf
                    End If
                End If

                ' sCommandLote is appended unescaped, as raw SQL, inside the insert branch. It
                ' runs whenever stock effects are not blocked, including when bNBaixa is True.
                sCommandKit &= sCommandLote & vbCrLf
            End If

            'COLOCAR O DEVIDO SINAL CASO SEJA ATUALIZAÇÃO DE PEDIDOS ORÇAMENTOS
            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

            sCommandKit += " END " & vbCrLf
            ' The second branch runs when the row exists, the incoming status is C and the stored
            ' status differs. The incoming status is embedded as a literal, so for any other
            ' status the test is false in SQL and control falls to the final ELSE. Repeating a
            ' cancellation also falls through, because the stored status is then already C.
            sCommandKit += " ELSE IF EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO (NOLOCK)  " & vbCrLf & " WHERE  " & vbCrLf & " NRO_MOVIMENTACAO = '" & SqlTexto(strItem.sNRO_MOVIMENTACAO) & "' AND  " & vbCrLf & " DTA_MOVIMENTACAO = '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' AND  " & vbCrLf & " COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND  " & vbCrLf & " IDE_SEQFIS = " & strItem.iIDE_SEQFIS & " AND  " & vbCrLf & " FLG_MOVIMENTACAO = '" & SqlTexto(strItem.sFLG_MOVIMENTACAO) & "' AND  " & vbCrLf & " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' AND " & vbCrLf & " '" & SqlTexto(strItem.sSTS_ITEM_MOVIMENTACAO) & "' = 'C' AND " & " STS_ITEM_MOVIMENTACAO" & " <> '" & SqlTexto(strItem.sSTS_ITEM_MOVIMENTACAO) & "') " & vbCrLf & " BEGIN " & vbCrLf

            ' Rewrites most columns of the existing row from the item, including status and
            ' QTD_PEDIDO. It leaves untouched the key columns, FLG_PRIMEIRO, FLG_CONTROLE, the
            ' curve, promotion, line and address columns, and QTD_ESTOQUE_ANTERIOR.
            sCommandKit += " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf & _
              " DSC_PRODUTO = '" & SqlTexto(strItem.sDSC_PRODUTO) & "' , " & vbCrLf & _
              " PER_DESC_1 = " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " PER_DESC_2 = " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " PER_DESC_3 = " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_DESC_1 = " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_DESC_2 = " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_DESC_3 = " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_DESC_CAIXA = " & strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_DESC_TOTAL = " & strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " COD_VENDEDOR = '" & SqlTexto(strItem.sCOD_VENDEDOR) & "' , " & vbCrLf & _
              " VLR_ITEM = " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_LIQUIDO = " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " NRO_CRM = '" & SqlTexto(strItem.sNRO_CRM) & "' , " & vbCrLf & _
              " COD_OCORRENCIA_ESTOQUE = '" & SqlTexto(strItem.sCOD_OCORRENCIA_ESTOQUE) & "' , " & vbCrLf & _
              " FLG_PREMIO = '" & SqlTexto(strItem.sFLG_PREMIO) & "' , " & vbCrLf & _
              " STS_ITEM_MOVIMENTACAO = '" & SqlTexto(strItem.sSTS_ITEM_MOVIMENTACAO) & "' , " & vbCrLf & _
              " DIA_DURACAO = '" & strItem.iDIA_DURACAO & "' , " & vbCrLf & _
              " DTA_DURACAO = '" & SqlTexto(strItem.sDTA_DURACAO) & "' , " & vbCrLf & _
              " IDE_MAQUINA = '" & SqlTexto(strItem.sIDE_MAQUINA) & "' , " & vbCrLf & _
              " VLR_PMU = '" & strItem.dVLR_PMU.ToString.Replace(",", ".") & "' , " & vbCrLf & _
              " VLR_COMPRA = '" & strItem.dVLR_COMPRA.ToString.Replace(",", ".") & "' , " & vbCrLf & _
              " QTD_EMBALAGEM = '" & strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & "' , " & vbCrLf & _
              " DSC_CLASSIFICACAO = '" & SqlTexto(strItem.sDSC_CLASSIFICACAO) & "' , " & vbCrLf & _
              " NRO_CFOP = '" & SqlTexto(strItem.sNRO_CFOP) & "' , " & vbCrLf & _
              " VLR_IPI = " & strItem.dVLR_IPI.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " COD_TRIBUTACAO = '" & SqlTexto(strItem.sCOD_TRIBUTACAO) & "' , " & vbCrLf & _
              " COD_UNIDADE = '" & SqlTexto(strItem.sCOD_UNIDADE) & "' , " & vbCrLf & _
              " COD_SITUACAO = '" & SqlTexto(strItem.sCOD_SITUACAO) & "' , " & vbCrLf & _
              " PER_TRIBUTACAO = " & strItem.dPER_TRIBUTACAO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " PER_SITUACAO = " & strItem.dPER_SITUACAO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_ICMS = " & strItem.dVLR_ICMS.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " COD_MVA = '" & SqlTexto(strItem.sCOD_MVA.ToString.Replace(",", ".")) & "' , " & vbCrLf & _
              " VLR_MVA = " & strItem.dVLR_MVA.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " NRO_CGCPF = '" & SqlTexto(strItem.sNRO_CGCPF) & "' , " & vbCrLf & _
              " QTD_ATENDIDO = " & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " QTD_PEDIDO = " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " QTD_RECEBIDO = " & strItem.dQTD_RECEBIDO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " COD_ORIGEM = '" & SqlTexto(strItem.sCOD_ORIGEM) & "' , " & vbCrLf & _
              " FLG_CGCPF = '" & SqlTexto(strItem.sFLG_CGCPF) & "' , " & vbCrLf & _
              " DSC_OPERACAO = '" & SqlTexto(strItem.sDSC_OPERACAO) & "' , " & vbCrLf & _
              " COD_PIS = '" & SqlTexto(strItem.sCOD_PIS) & "' , " & vbCrLf & _
              " FLG_PIS = '" & SqlTexto(strItem.sFLG_PIS) & "' , " & vbCrLf & _
              " COD_COFINS = '" & SqlTexto(strItem.sCOD_COFINS) & "' , " & vbCrLf & _
              " FLG_COFINS = '" & SqlTexto(strItem.sFLG_COFINS) & "' , " & vbCrLf & _
              " FLG_OPERACAO = '" & SqlTexto(strItem.sFLG_OPERACAO) & "' , " & vbCrLf & _
              " VLR_BASE = " & strItem.dVLR_BASE.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_SUBSTITUICAO = " & strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " NRO_LOTE = '" & SqlTexto(strItem.sNRO_LOTE) & "' , " & vbCrLf & _
              " DTA_ULT_ALTERACAO = GETDATE() , " & vbCrLf & _
              " COD_ADMINISTRADOR = '" & SqlTexto(strItem.sCOD_ADMINISTRADOR) & "'," & _
              "  " & vbCrLf & " VLR_TROCA = " & strItem.dVLR_TROCA.ToString.Replace(",", ".") & "," & vbCrLf & _
              " FLG_TROCA = '" & SqlTexto(strItem.sFLG_TROCA) & "', " & vbCrLf & _
              " FLG_KIT = '" & SqlTexto(strItem.sFLG_KIT) & "', " & vbCrLf & _
              " VLR_OUTROS = " & strItem.dVLR_OUTROS.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_FRETE = " & strItem.dVLR_FRETE.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_SUBSTITUICAO_RETIDA = " & strItem.dVLR_SUBSTITUICAO_RETIDA.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_ICMS_RETIDA = " & strItem.dVLR_ICMS_RETIDA.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_ICMS_SUBSTITUTO = " & strItem.dVLR_ICMS_SUBSTITUTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                 " VLR_DESPESAS = " & strItem.dVLR_DESPESAS.ToString.Replace(",", ".") & " " & vbCrLf

            ' A cancellation restores QTD_ESTOQUE from the saved QTD_ESTOQUE_ANTERIOR. The leading
            ' comma continues the SET list, so this line must stay after VLR_DESPESAS and before
            ' WHERE.
            If strItem.sSTS_ITEM_MOVIMENTACAO = "C" Then
                sCommandKit += ", QTD_ESTOQUE = QTD_ESTOQUE_ANTERIOR " & vbCrLf
            End If

            ' Targets the row by the same six columns tested in the IF EXISTS conditions.
            sCommandKit += " WHERE " & vbCrLf & _
              " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' AND " & vbCrLf & _
              " COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND " & vbCrLf & _
              " NRO_MOVIMENTACAO = '" & SqlTexto(strItem.sNRO_MOVIMENTACAO) & "' AND " & vbCrLf & _
              " FLG_MOVIMENTACAO = '" & SqlTexto(strItem.sFLG_MOVIMENTACAO) & "' AND " & vbCrLf & _
              " DTA_MOVIMENTACAO = '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' AND " & vbCrLf & _
              " IDE_SEQFIS = '" & strItem.iIDE_SEQFIS & "' " & vbCrLf

            ' Restocking is generated only when bF6 is False, the status is D or C, and stock
            ' effects are not blocked. It sits inside the second branch, so in SQL it runs only
            ' when that branch's condition holds.
            If bF6 = False Then
                If strItem.sSTS_ITEM_MOVIMENTACAO = "D" Or strItem.sSTS_ITEM_MOVIMENTACAO = "C" Then
                    ' This occurrence text reports dQTD_ESTOQUE and dQTD_ESTOQUE plus dQTD_PEDIDO,
                    ' so stock 10 and quantity 3 read de 10 Para 13. Under Baixa it shows bNBaixa
                    ' itself, whereas the insert branch shows its negation.
                    If bBloqueia Then


                        'TB_OCORRENCIA
                        sCommandKit += " INSERT INTO TB_OCORRENCIA( " & vbCrLf & _
                        " DSC_OCORRENCIA, " & vbCrLf & _
                        " DTA_OCORRENCIA, " & vbCrLf & _
                        " COD_LOJA, " & vbCrLf & _
                        " COD_TIPO_OCORRENCIA, " & vbCrLf & _
                        " COD_RELACIONADO, " & vbCrLf & _
                        " DTA_ULT_ALTERACAO, " & vbCrLf & _
                        " COD_USUARIO) " & vbCrLf & _
                        " VALUES( " & vbCrLf & _
                        " 'Alterou Estoque Do Produto de " & strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & _
                        " Para " & Decimal.Add(strItem.dQTD_ESTOQUE, strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & " Venda: " & SqlTexto(strItem.sNRO_MOVIMENTACAO) & " Status: " & SqlTexto(strItem.sSTS_ITEM_MOVIMENTACAO) & " Lote: " & sCommandLote.Replace("'", "") & " Baixa: " & bNBaixa & "', " & vbCrLf & _
                        " '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "', " & vbCrLf & _
                        " '" & SqlTexto(strItem.sCOD_LOJA) & "', " & vbCrLf & _
                        " 'U', " & vbCrLf & _
                        " '" & SqlTexto(strItem.sCOD_PRODUTO) & "', " & vbCrLf & _
                        " GETDATE(), " & vbCrLf & _
                        "'" & SqlTexto(sCodUsuario) & "' ) " & vbCrLf

                        'TB_PRODUTO_ESTOQUE
                        If bNBaixa = False Then
                            ' Adds dQTD_PEDIDO back to QTA_ESTOQUE and applies the same
                            ' latest-date rule to DTA_ULTIMA_VENDA. The ELSE part again falls back
                            ' to the main code found through TB_CODIGO_ALTERNATIVO. The whole step
                            ' is skipped when bNBaixa is True.
                            sCommandKit += " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' AND COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "') " & vbCrLf & " BEGIN  " & vbCrLf & " UPDATE TB_PRODUTO_ESTOQUE SET " & _
                            " QTA_ESTOQUE = QTA_ESTOQUE + " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & _
                            " DTA_ULTIMA_VENDA = (CASE WHEN '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' < DTA_ULTIMA_VENDA" & " THEN DTA_ULTIMA_VENDA ELSE '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' END) " & vbCrLf & _
                            " WHERE " & _
                               " COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND " & _
                               " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' " & vbCrLf & " END " & vbCrLf
                            sCommandKit += " ELSE " & vbCrLf & " BEGIN " & vbCrLf & " UPDATE TB_PRODUTO_ESTOQUE SET " & _
                            " QTA_ESTOQUE = QTA_ESTOQUE + " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & _
                            " DTA_ULTIMA_VENDA = (CASE WHEN '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' < DTA_ULTIMA_VENDA" & " THEN DTA_ULTIMA_VENDA ELSE '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' END) " & vbCrLf & _
                            " WHERE " & _
                               " COD_PRODUTO = (SELECT TOP 1 COD_PRODUTO FROM TB_CODIGO_ALTERNATIVO WHERE COD_ALTERNATIVO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "') AND " & _
                               " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' " & vbCrLf & " END " & vbCrLf
                        End If
                        ' The lote text is appended here as well, after the restocking and still
                        ' inside the cancellation branch.
                        sCommandKit += sCommandLote & vbCrLf

                    End If
                End If
            End If

            ' Closes the second branch; the final ELSE covers an existing row that is not being
            ' switched to C.
            sCommandKit += " END " & vbCrLf

            ' In the final branch the row already exists and this is not a new cancellation. Only
            ' the discounts, values, QTD_PEDIDO, base, substitution, PMU and troca are refreshed.
            ' No stock, occurrence or lote statement is generated here, so re-sending an item with
            ' a new price or quantity leaves TB_PRODUTO_ESTOQUE and QTD_ESTOQUE as they were.
            sCommandKit += " ELSE " & vbCrLf & " BEGIN " & vbCrLf

            '08-2019
            sCommandKit += " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf & _
             " PER_DESC_1 = " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " PER_DESC_2 = " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " PER_DESC_3 = " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_DESC_1 = " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_DESC_2 = " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_DESC_3 = " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_DESC_CAIXA = " & strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_DESC_TOTAL = " & strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_ITEM = " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_LIQUIDO = " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " QTD_PEDIDO = " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_BASE = " & strItem.dVLR_BASE.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " VLR_SUBSTITUICAO = " & strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & " , " & vbCrLf & _
             " VLR_PMU = " & strItem.dVLR_PMU.ToString.Replace(",", ".") & " , " & vbCrLf & _
              " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
              " VLR_TROCA = " & strItem.dVLR_TROCA.ToString.Replace(",", ".") & vbCrLf & _
              "  WHERE " & vbCrLf & _
              " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' AND " & vbCrLf & _
              " COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND " & vbCrLf & _
              " NRO_MOVIMENTACAO = '" & SqlTexto(strItem.sNRO_MOVIMENTACAO) & "' AND " & vbCrLf & _
              " FLG_MOVIMENTACAO = '" & SqlTexto(strItem.sFLG_MOVIMENTACAO) & "' AND " & vbCrLf & _
              " DTA_MOVIMENTACAO = '" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "' AND " & vbCrLf & _
              " IDE_SEQFIS = '" & strItem.iIDE_SEQFIS & "' " & vbCrLf


            ' Closes the final ELSE, completing one IF / ELSE IF / ELSE statement, so exactly one
            ' branch runs each time the batch executes.
            sCommandKit += " END " & vbCrLf
        Catch ex As Exception
            ' Any exception while building leaves an empty string; the exception is not rethrown,
            ' so an empty return is the only sign of failure.
            sCommandKit = String.Empty
        End Try

        Return sCommandKit
    End Function

    ''' <summary>
    ''' Escapes a value for a single-quoted SQL literal by doubling each quote, so Pão d'água
    ''' becomes Pão d''água; Nothing yields an empty string. It does not add the surrounding quotes,
    ''' which the calling code writes itself.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        If sValor Is Nothing Then
            Return String.Empty
        End If
        Return sValor.Replace("'", "''")
    End Function


End Class
