' Builds one sale-item row in a product DataGridView in two ways, and both must keep the same
' positional column layout. AlimentaGridItens takes a product DataRow plus prices, quantity,
' discounts and lot data. For prescription items it also takes the last row of a prescription
' table, and it adds the quantity to an item-count label. AlimentaGridItensF3 rebuilds a row from
' one stored item DataRow and recomputes its prices through AcertaValoresItem. Both then put the
' current cell on the last row's quantity cell and sort the grid descending by its sequence
' column, reading decimal settings from ProPublicas and formatting through objAUX.
Imports Conexao.Conexao
Imports Auxiliares.Criptografia
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports Microsoft.Reporting.WinForms
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel
Imports PBM.Classes
Imports Entregas.Classes.RegistroEntrega
Imports Auxiliares.Data
Imports Auxiliares.Publicas
Imports Almevik

Partial Public Class FuncoesClass

#Region "AlimentaGridItem"
    ''' <summary>
    ''' Returns True when the row is added; every failure is rethrown, so False never reaches the
    ''' caller. Nothing here derives dVlrTot, dVlrFinal or the discount arguments from price and
    ''' quantity, so the caller must have computed them already. dVlrFinal is ByRef but only read.
    ''' drProd is always required, drPrdPromo only when sCodPromo is non-empty, and dtReceita only
    ''' when bReceitaIde is True. The Itens label and the grid are changed in place.
    ''' </summary>
    Public Shared Function AlimentaGridItens(ByVal dQtd As Decimal,
                                             ByVal dPerPromo As Decimal,
                                             ByVal dVlrPromo As Decimal,
                                             ByVal dPerDescItem As Decimal,
                                             ByVal dVlrDescItem As Decimal,
                                             ByRef dVlrFinal As Decimal,
                                             ByVal sAux As String,
                                             ByVal dVlrTot As Decimal,
                                             ByVal iSeq As Integer,
                                             ByVal sCodPromo As String,
                                             ByVal strlote As ClassEstrutura.TB_LOTE,
                                             ByVal sViaApli As String,
                                             ByVal dQtdApli As String,
                                             ByVal dQtdUtilDia As Decimal,
                                             ByVal dQtdReceita As Decimal,
                                             ByVal dPerDescT As Decimal,
                                             ByVal dVlrDescT As Decimal,
                                             ByVal sStsVenda As String,
                                             ByVal bReceitaIde As Boolean,
                                             ByVal drProd As System.Data.DataRow,
                                             ByVal drPrdPromo As System.Data.DataRow,
                                             ByVal dtReceita As System.Data.DataTable,
                                             ByRef ProdutoDataGridView As DataGridView,
                                             ByRef Itens As Label,
                                             ByVal sVendedor As String,
                                             ByVal bCheckout As Boolean) As Boolean
        Dim bRet, bRecDelimitada As Boolean, nSeqRec As Integer = 0, iSeqGrid As Integer = 0
        Dim sFlgTabela As String = New String(String.Empty)
        Dim sFlgComissao As String = New String(String.Empty)
        ' vlrBase starts as the catalogue sale price and ends as the unit price actually charged,
        ' which goes to column 13 beside the unchanged catalogue price in column 12.
        Dim vlrBase As Decimal = 0, vlrLista As Decimal = 0, vlrDescT As Decimal = 0, vlrPercent As Decimal = 0
        Try
            bRet = False
            ' The Itens label keeps a running count of units added. CInt rounds to the nearest
            ' integer with halves going to the even number, so a first item of 2.5 shows 2 and one
            ' of 3.5 shows 4.
            If Itens.Text = String.Empty Then
                Itens.Text = CInt(dQtd)
            Else
                ' The label text is converted to a number before the addition: text "3" plus dQtd
                ' 1.5 gives 4.5, which CInt turns into 4. Label text that is not numeric makes the
                ' conversion throw and ends in the Catch below.
                Itens.Text = CInt(Itens.Text + dQtd)
            End If
            ' True only when the product row's table has a DSC_NFE_MENSAGEM column. It gates the
            ' three integration and NF-e values near the end of the row, which get empty strings
            ' otherwise, so the row keeps the same length for tables without those fields. A
            ' Nothing drProd gives False here but fails at VALOR_VENDA below.
            Dim bVersao As Boolean = drProd IsNot Nothing AndAlso drProd.Table.Columns.IndexOf("DSC_NFE_MENSAGEM") > -1

            ' Sequence number for column 0, one past the current row count: a grid with 3 rows
            ' gives the new row 4.
            iSeqGrid = ProdutoDataGridView.Rows.Count + 1

            'atribui os valores do produto na grid
            vlrBase = CDec(drProd("VALOR_VENDA"))
            ' These copies start from the requested whole-sale discount. The promotion check below
            ' may clear them, while dPerDescT and dVlrDescT still reach their own columns
            ' unchanged, so the grid keeps both the requested discount and the applied one.
            vlrPercent = dPerDescT
            vlrDescT = dVlrDescT
            ' A promotion takes part only when sCodPromo is non-empty, and sFlgTabela then comes
            ' from the promotion row. drPrdPromo must be supplied in that case, otherwise this
            ' access throws and is rewrapped by the Catch. With an empty code, column 18 stays
            ' empty.
            If sCodPromo <> String.Empty Then
                sFlgTabela = drPrdPromo("FLAG_TABELA").ToString
                ' Only a positive promotional value changes prices. dVlrPromo 0 leaves vlrBase and
                ' both discount copies as they were, even when a promotion code is present.
                If dVlrPromo > 0 Then
                    ' Outside checkout, the promotional value is taken off the unit price and the
                    ' applied whole-sale discount is cleared. Example: VALOR_VENDA 10.00,
                    ' dVlrPromo 1.50 and dPerDescT 5 give vlrBase 8.50 and vlrPercent 0, so column
                    ' 19 shows 5.00 and column 20 stays empty. In checkout, vlrBase stays 10.00
                    ' and both columns show 5.00.
                    If bCheckout = False Then
                        vlrBase = (vlrBase - dVlrPromo)
                        vlrPercent = 0
                        vlrDescT = 0
                    End If
                End If
            End If
            ' Every product field below is read by column name from drProd. A column missing from
            ' its table makes DataRow.Item throw ArgumentException, which ends in the Catch.
            With drProd
                ' Prescription items carry the prescriber, patient and address data of the last
                ' row in dtReceita. The other branch fills those same positions with Nothing,
                ' empty text or 0, so both rows have the same length.
                If bReceitaIde = True Then
                    ' A zero prescription quantity falls back to the quantity being sold, so dQtd
                    ' 2 with dQtdReceita 0 records 2.
                    If dQtdReceita = 0 Then dQtdReceita = dQtd
                    ' Uses the newest prescription row. dtReceita needs at least one row, because
                    ' an empty table gives index -1 and the first Rows(nSeqRec) lookup below
                    ' throws.
                    nSeqRec = dtReceita.Rows.Count - 1
                    ' A zero package quantity is written back as 1 into drProd itself. The
                    ' caller's DataRow therefore changes too, and column 9 never shows 0.
                    If .Item("QTA_EMBALAGEM") = 0 Then .Item("QTA_EMBALAGEM") = 1

                    ' Values are positional and must follow the grid's column order. The same
                    ' order is used by the other Rows.Add call here and by both calls in
                    ' AlimentaGridItensF3, so adding or moving a column means editing all four.
                    ' Column 14 holds the quantity with iCasasQtd decimals and column 15 the line
                    ' total at 2 decimals. After iSeq come three discount percents, three discount
                    ' values and the final value. Here the middle slot of each triple is 0, where
                    ' AlimentaGridItensF3 writes PER_DESC_2 and VLR_DESC_2.
                    ProdutoDataGridView.Rows.Add(iSeqGrid,
                                                 .Item("COD_TIPO_PRODUTO").ToString.ToUpper,
                                                 .Item("COD_PRODUTO"),
                                                 .Item("DSC_PRODUTO").ToString.ToUpper,
                                                 .Item("COD_UNIDADE").ToString,
                                                 .Item("COD_TRIBUTACAO").ToString,
                                                 String.Empty,
                                                 sStsVenda,
                                                 .Item("QTA_ESTOQUE"),
                                                 .Item("QTA_EMBALAGEM"),
                                                 .Item("VALOR_PMU"),
                                                 .Item("VALOR_COMPRA"),
                                                 CDec(objAUX.FormatDec(CStr(.Item("VALOR_VENDA")), ProPublicas.iCasasVlr, True)),
                                                 CDec(objAUX.FormatDec(CStr(vlrBase), ProPublicas.iCasasVlr, True)),
                                                 CDec(objAUX.FormatDec(CStr(dQtd), ProPublicas.iCasasQtd, True)),
                                                 CDec(objAUX.FormatDec(CStr(dVlrTot), 2, True)),
                                                 sAux,
                                                 sCodPromo,
                                                 sFlgTabela,
                                                 IIf(dPerDescT > 0,
                                                     CDec(objAUX.FormatDec(CStr(dPerDescT), 2, True)),
                                                     String.Empty),
                                                 IIf(vlrPercent > 0,
                                                     CDec(objAUX.FormatDec(CStr(vlrPercent), 2, True)),
                                                     String.Empty),
                                                 IIf(dVlrDescT > 0,
                                                     CDec(objAUX.FormatDec(CStr(dVlrDescT), ProPublicas.iCasasVlr, True)),
                                                     String.Empty),
                                                 IIf(vlrDescT > 0,
                                                     CDec(objAUX.FormatDec(CStr(vlrDescT), 2, True)),
                                                     String.Empty),
                                                 iSeq,
                                                 dPerDescItem,
                                                 0,
                                                 dPerPromo,
                                                 dVlrDescItem,
                                                 0,
                                                 dVlrPromo,
                                                 dVlrFinal,
                                                 sVendedor,
                                                 String.Empty,
                                                 0,
                                                 .Item("COD_CFOP").ToString.Trim,
                                                 .Item("DSC_CFOP").ToString.Trim,
                                                 .Item("VLR_IPI"),
                                                 .Item("PER_TRIBUTACAO"),
                                                 .Item("COD_SITUACAO").ToString,
                                                 .Item("PER_SITUACAO"),
                                                 .Item("DSC_CLASSIFICACAO").ToString,
                                                 .Item("PER_NACIONAL"),
                                                 .Item("PER_ESTADUAL"),
                                                 .Item("PER_MUNICIPAL"),
                                                 .Item("DSC_FONTE").ToString,
                                                 .Item("DSC_CHAVE").ToString,
                                                 .Item("COD_ORIGEM").ToString,
                                                 .Item("COD_MVA").ToString,
                                                 String.Empty,
                                                 .Item("COD_PIS").ToString,
                                                 .Item("PER_PIS").ToString,
                                                 .Item("COD_COFINS").ToString,
                                                 .Item("PER_COFINS").ToString,
                                                 .Item("DSC_CEST").ToString,
                                                 .Item("FLAG_KIT").ToString,
                                                 .Item("FLAG_MAXIMO").ToString,
                                                 .Item("DESCONTO_MAXIMO"),
                                                 .Item("PORCENTO_DESCONTO"),
                                                 .Item("FLAG_DESCONTO").ToString,
                                                 .Item("PER_DESCONTO_LINHA"),
                                                 .Item("FLAG_CONTROLE").ToString,
                                                 .Item("COD_MS").ToString,
                                                 .Item("COD_RECEITUARIO").ToString,
                                                .Item("COD_LINHA_PRODUTO").ToString,
                                                .Item("CURVA_ABCQ").ToString,
                                                .Item("CURVA_ABCV").ToString,
                                                .Item("CURVA_RANKQ").ToString,
                                                .Item("CURVA_RANKV").ToString,
                                                .Item("COD_ENDERECO_PRODUTO").ToString,
                                                .Item("PER_MARGEM"),
                                                 String.Empty,
                                                 dQtdUtilDia, dQtdApli, sViaApli,
                                                 strlote.sNRO_LOTE, strlote.sDTA_VENCIMENTO, strlote.sDTA_FABRICACAO,
                                                 dtReceita.Rows(nSeqRec).Item("NRO_CRM"),
                                                    dtReceita.Rows(nSeqRec).Item("DTA_RECEITA"),
                                                    dtReceita.Rows(nSeqRec).Item("COD_CID"),
                                                    dtReceita.Rows(nSeqRec).Item("COD_TIPO_DOCUMENTO"),
                                                    dtReceita.Rows(nSeqRec).Item("COD_ORGAO"),
                                                    dtReceita.Rows(nSeqRec).Item("DSC_PACIENTE"),
                                                    dtReceita.Rows(nSeqRec).Item("NRO_DOCUMENTO"),
                                                    dtReceita.Rows(nSeqRec).Item("COD_UF"),
                                                    dtReceita.Rows(nSeqRec).Item("NRO_IDADE"),
                                                    dtReceita.Rows(nSeqRec).Item("FLG_SEXO"),
                                                    dtReceita.Rows(nSeqRec).Item("FLG_PROLONGADO"),
                                                    dtReceita.Rows(nSeqRec).Item("DSC_COMPRADOR"),
                                                    dtReceita.Rows(nSeqRec).Item("DSC_NOTIFICACAO"),
                                                    dQtdReceita,
                                                    dtReceita.Rows(nSeqRec).Item("IDE_RECEITA"),
                                                    dtReceita.Rows(nSeqRec).Item("NRO_CEP"),
                                                    dtReceita.Rows(nSeqRec).Item("NOME_LOGRADOURO"),
                                                    dtReceita.Rows(nSeqRec).Item("NRO_IMOVEL"),
                                                    dtReceita.Rows(nSeqRec).Item("BAIRRO"),
                                                    dtReceita.Rows(nSeqRec).Item("MUNICIPIO"),
                                                    dtReceita.Rows(nSeqRec).Item("NRO_FONE"),
                                                    dtReceita.Rows(nSeqRec).Item("COD_CLIENTE"),
                                                    dtReceita.Rows(nSeqRec).Item("COD_DEPENDENTE"),
                                                    dtReceita.Rows(nSeqRec).Item("DSC_OBSERVACAO"),
                                                 Nothing,
                                                 "",
                                                 "",
                                                 .Item("COD_FABRICANTE").ToString,
                                                 .Item("DSC_FANTASIA").ToString,
                                                 .Item("DSC_ENDERECO_PRODUTO").ToString.Trim,
                                                 0,
                                                 strlote.sNRO_MOVIMENTACAO,
                                                  strlote.sDTA_MOVIMENTACAO,
                                                  .Item("DSC_TECNICO").ToString.ToUpper,
                                                  .Item("PER_REDUCAO"),
                                                  If(bVersao, .Item("DSC_OBSERVACAO_INTEGRACAO"), ""),
                                                  If(bVersao, .Item("DSC_NFE_MENSAGEM"), ""),
                                                  If(bVersao, .Item("NRO_CFOP_INTEGRACAO"), ""),
                                                  String.Empty, .Item("VALOR_SUBSTITUICAO_RETIDA"),
                                                  .Item("VALOR_ICMS_RETIDA"),
                                                  .Item("VALOR_ICMS_SUBSTITUTO"))
                Else
                    ' Same package-quantity guard as the prescription branch, since both rows fill
                    ' column 9 from QTA_EMBALAGEM.
                    If .Item("QTA_EMBALAGEM") = 0 Then .Item("QTA_EMBALAGEM") = 1

                    ' Non-prescription row with the same layout. The CRM position gets an empty
                    ' string, the prescription quantity gets 0 and the other prescription
                    ' positions get Nothing. IIf evaluates both of its branches every time, which
                    ' costs nothing extra here because each branch only formats a value already in
                    ' hand. The discount cells receive either a Decimal or an empty string.
                    ProdutoDataGridView.Rows.Add(iSeqGrid,
                                                 .Item("COD_TIPO_PRODUTO").ToString.ToUpper,
                                                 .Item("COD_PRODUTO"),
                                                 .Item("DSC_PRODUTO").ToString.ToUpper,
                                                 .Item("COD_UNIDADE").ToString,
                                                 .Item("COD_TRIBUTACAO").ToString,
                                                 String.Empty,
                                                 sStsVenda,
                                                 .Item("QTA_ESTOQUE"),
                                                 .Item("QTA_EMBALAGEM"),
                                                 .Item("VALOR_PMU"),
                                                 .Item("VALOR_COMPRA"),
                                                 CDec(objAUX.FormatDec(CStr(.Item("VALOR_VENDA")), ProPublicas.iCasasVlr, True)),
                                                 CDec(objAUX.FormatDec(CStr(vlrBase), ProPublicas.iCasasVlr, True)),
                                                 CDec(objAUX.FormatDec(CStr(dQtd), ProPublicas.iCasasQtd, True)),
                                                 CDec(objAUX.FormatDec(CStr(dVlrTot), 2, True)),
                                                sAux,
                                                 sCodPromo,
                                                 sFlgTabela,
                                                 IIf(dPerDescT > 0,
                                                     CDec(objAUX.FormatDec(CStr(dPerDescT), 2, True)),
                                                     String.Empty),
                                                 IIf(vlrPercent > 0,
                                                     CDec(objAUX.FormatDec(CStr(vlrPercent), 2, True)),
                                                     String.Empty),
                                                 IIf(dVlrDescT > 0,
                                                     CDec(objAUX.FormatDec(CStr(dVlrDescT), ProPublicas.iCasasVlr, True)),
                                                     String.Empty),
                                                 IIf(vlrDescT > 0,
                                                     CDec(objAUX.FormatDec(CStr(vlrDescT), 2, True)),
                                                     String.Empty),
                                                 iSeq,
                                                 dPerDescItem,
                                                 0,
                                                 dPerPromo,
                                                 dVlrDescItem,
                                                 0,
                                                 dVlrPromo,
                                                 dVlrFinal,
                                                 sVendedor,
                                                 String.Empty,
                                                 0,
                                                 .Item("COD_CFOP").ToString.Trim,
                                                 .Item("DSC_CFOP").ToString.Trim,
                                                 .Item("VLR_IPI"),
                                                 .Item("PER_TRIBUTACAO"),
                                                 .Item("COD_SITUACAO").ToString,
                                                 .Item("PER_SITUACAO"),
                                                 .Item("DSC_CLASSIFICACAO").ToString,
                                                 .Item("PER_NACIONAL"),
                                                 .Item("PER_ESTADUAL"),
                                                 .Item("PER_MUNICIPAL"),
                                                 .Item("DSC_FONTE").ToString,
                                                 .Item("DSC_CHAVE").ToString,
                                                 .Item("COD_ORIGEM").ToString,
                                                 .Item("COD_MVA").ToString,
                                                 String.Empty,
                                                 .Item("COD_PIS").ToString,
                                                 .Item("PER_PIS").ToString,
                                                 .Item("COD_COFINS").ToString,
                                                 .Item("PER_COFINS").ToString,
                                                 .Item("DSC_CEST").ToString,
                                                 .Item("FLAG_KIT").ToString,
                                                 .Item("FLAG_MAXIMO").ToString,
                                                 .Item("DESCONTO_MAXIMO"),
                                                 .Item("PORCENTO_DESCONTO"),
                                                 .Item("FLAG_DESCONTO").ToString,
                                                 .Item("PER_DESCONTO_LINHA"),
                                                 .Item("FLAG_CONTROLE").ToString,
                                                 .Item("COD_MS").ToString,
                                                 .Item("COD_RECEITUARIO").ToString,
                                               .Item("COD_LINHA_PRODUTO").ToString,
                                               .Item("CURVA_ABCQ").ToString,
                                               .Item("CURVA_ABCV").ToString,
                                               .Item("CURVA_RANKQ").ToString,
                                               .Item("CURVA_RANKV").ToString,
                                               .Item("COD_ENDERECO_PRODUTO").ToString,
                                               .Item("PER_MARGEM"),
                                                 String.Empty,
                                                  dQtdUtilDia, dQtdApli, sViaApli,
                                                 strlote.sNRO_LOTE,
                                                 strlote.sDTA_VENCIMENTO,
                                                 strlote.sDTA_FABRICACAO,
                                                 "",
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 0,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 Nothing,
                                                 "",
                                                 "",
                                                 .Item("COD_FABRICANTE").ToString,
                                                 .Item("DSC_FANTASIA").ToString,
                                                 .Item("DSC_ENDERECO_PRODUTO").ToString.Trim,
                                                 0,
                                                 strlote.sNRO_MOVIMENTACAO,
                                                 strlote.sDTA_MOVIMENTACAO,
                                                 .Item("DSC_TECNICO").ToString.ToUpper,
                                                 .Item("PER_REDUCAO"),
                                                If(bVersao, .Item("DSC_OBSERVACAO_INTEGRACAO"), ""),
                                                If(bVersao, .Item("DSC_NFE_MENSAGEM"), ""),
                                                If(bVersao, .Item("NRO_CFOP_INTEGRACAO"), ""),
                                                  String.Empty, .Item("VALOR_SUBSTITUICAO_RETIDA"),
                                                  .Item("VALOR_ICMS_RETIDA"),
                                                  .Item("VALOR_ICMS_SUBSTITUTO"))
                End If
            End With
            'seta a ultima linha incluida para a visualizacao
            ProdutoDataGridView.CurrentCell() = ProdutoDataGridView.Rows(ProdutoDataGridView.Rows.Count - 1).Cells(14)

            'faz a ordenação do grid
            If ProdutoDataGridView.Rows.Count > 1 Then
                ' Column 0 holds the sequence number, so a descending sort lists the highest
                ' number first: rows 1, 2, 3 show as 3, 2, 1. A grid with a single row skips the
                ' sort.
                ProdutoDataGridView.Sort(ProdutoDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            End If
            ' Reached only after the row is added, the current cell is moved and the grid is
            ' sorted.
            bRet = True
        Catch ex As Exception
            ' Every failure becomes a plain Exception whose message starts with the method name.
            ' This includes missing columns in drProd or dtReceita, a Nothing promotion row and
            ' failed casts. The original exception is not attached as InnerException, so its type
            ' and stack trace do not reach callers.
            Throw New Exception("AlimentaGridItens - " & vbCrLf & ex.Message)
        End Try
        ' Always True at this point, because every failure path throws before getting here.
        Return bRet
    End Function
#End Region

#Region "AlimentaGridItemF3"
    ''' <summary>
    ''' Rebuilds a grid row from one stored item row. That row's columns already hold what
    ''' AlimentaGridItens receives as separate arguments: QTD_PEDIDO, STS_ITEM_ORCAMENTO, PER_DESC_1
    ''' to PER_DESC_3, VLR_DESC_1 to VLR_DESC_3, VLR_LIQUIDO and the prescription fields. No return
    ''' type is declared, so the result is an Object holding True on success, and failures throw.
    ''' iSeq goes to the column after the discount percents, and the two discount arguments are only
    ''' read despite being ByRef.
    ''' </summary>
    Public Shared Function AlimentaGridItensF3(ByVal drItens As DataRow, ByRef dgvAux As DataGridView,
                                                           ByRef iSeq As String,
                                                           ByRef dPerDescontoT As Decimal,
                                                           ByRef dVlrDescontoT As Decimal, ByVal bReceita As Boolean)
        Dim sDtaRecAux As New String(String.Empty),
                                   nSeq As Integer = 0
        Dim iSeqGrid As Integer = dgvAux.Rows.Count - 1
        ' Starts as False; only the last step of the Try sets it to True.
        AlimentaGridItensF3 = False
        Try
            ' Same schema check as in AlimentaGridItens, here applied to the stored item row's
            ' table.
            Dim bVersao As Boolean = drItens IsNot Nothing AndAlso drItens.Table.Columns.IndexOf("DSC_NFE_MENSAGEM") > -1

            ' Fields are read by name from drItens, so its table must expose every listed column.
            ' This includes DTA_RECEITA, NRO_CRM and the lot columns even when bReceita is False.
            With drItens
                ' Both price columns use vlrBase (the unit price), the line-total column uses
                ' vlrLista (the line total) and vlrBaseAux starts from vlrLista, all as they stand
                ' after the AcertaValoresItem call. Any change to that call changes every price
                ' this row shows.
                Dim vlrLista As Decimal = 0, vlrBase As Decimal = CDec(.Item("VALOR_VENDA")), dQtd As Decimal = CDec(.Item("QTD_PEDIDO"))
                ' VALOR_VENDA and QTD_PEDIDO must convert to Decimal; a null in either throws
                ' before this call and lands in the Catch. vlrLista enters the call as 0.
                AcertaValoresItem(vlrBase, dQtd, vlrLista, Nothing, "S")
                ' A null prescription date gives empty text, so no conversion is attempted. Any
                ' non-empty text must parse with CDate or the method throws. The converted date
                ' text is written only by the prescription branch.
                If .Item("DTA_RECEITA").ToString <> String.Empty Then
                    sDtaRecAux = _oData.DToS(CDate(.Item("DTA_RECEITA").ToString))
                End If

                ' The discount value is rounded to 2 decimals with Math.Round's default
                ' midpoint-to-even rule, so 2.005 becomes 2.00 and 2.015 becomes 2.02. vlrBaseAux
                ' is the line total minus that rounded discount: vlrLista 20.00 with 2.005 gives
                ' 18.00. The prescription branch shows that figure as the final value.
                Dim dVlrDesconto As Decimal = Math.Round(dVlrDescontoT, 2), vlrBaseAux As Decimal = vlrLista - dVlrDesconto

                'atribui valores do produto ao vetor
                If bReceita Then
                    ' Prescription row, numbered row count plus one. Both percent columns get
                    ' dPerDescontoT and both value columns get the rounded discount, since no
                    ' promotion adjusts them here. Column 16 gets "*" when VLR_DESC_3 is positive.
                    ' FormatDec receives the Decimal directly and its result is stored
                    ' unconverted, whereas AlimentaGridItens wraps the same price columns in CDec.
                    ' The stored row supplies NRO_TROCA, COD_ADMINISTRADOR, VLR_REEMBOLSO and
                    ' QTD_IMPRIME where AlimentaGridItens writes empty text or 0. The two
                    ' positions after QTD_UTILIZACAO_DIA stay empty.
                    dgvAux.Rows.Add((dgvAux.Rows.Count + 1),
                                    .Item("COD_TIPO_PRODUTO").ToString.ToUpper,
                                    .Item("COD_PRODUTO"),
                                    .Item("DSC_PRODUTO").ToString.ToUpper,
                                    .Item("COD_UNIDADE").ToString,
                                    .Item("COD_TRIBUTACAO").ToString,
                                    String.Empty,
                                    .Item("STS_ITEM_ORCAMENTO"),
                                    .Item("QTA_ESTOQUE"),
                                    .Item("QTA_EMBALAGEM"),
                                    .Item("VALOR_PMU"),
                                    .Item("VALOR_COMPRA"),
                                    objAUX.FormatDec(vlrBase, ProPublicas.iCasasVlr, True),
                                    objAUX.FormatDec(vlrBase, ProPublicas.iCasasVlr, True),
                                    objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True),
                                    objAUX.FormatDec(vlrLista, 2, True),
                                    IIf(.Item("VLR_DESC_3") > 0, "*", String.Empty),
                                    .Item("COD_PROMOCAO").ToString.Trim,
                                    .Item("FLAG_TABELA").ToString.Trim,
                                    IIf(dPerDescontoT > 0,
                                        CDec(objAUX.FormatDec(CStr(dPerDescontoT), 2, True)),
                                        String.Empty),
                                    IIf(dPerDescontoT > 0,
                                        CDec(objAUX.FormatDec(CStr(dPerDescontoT), 2, True)),
                                        String.Empty),
                                    IIf(dVlrDesconto > 0, dVlrDesconto, String.Empty),
                                    IIf(dVlrDesconto > 0, dVlrDesconto, String.Empty),
                                    iSeq,
                                    .Item("PER_DESC_1"),
                                    .Item("PER_DESC_2"),
                                    .Item("PER_DESC_3"),
                                    .Item("VLR_DESC_1"),
                                    .Item("VLR_DESC_2"),
                                    .Item("VLR_DESC_3"),
                                    CDec(objAUX.FormatDec(CStr(vlrBaseAux), 2, True)),
                                    .Item("COD_VENDEDOR").ToString.Trim,
                                    .Item("COD_ADMINISTRADOR").ToString.Trim,
                                    .Item("VLR_REEMBOLSO"),
                                    .Item("COD_CFOP").ToString.Trim,
                                    .Item("DSC_CFOP").ToString.Trim,
                                    .Item("VLR_IPI"),
                                    .Item("PER_TRIBUTACAO"),
                                    .Item("COD_SITUACAO").ToString,
                                    .Item("PER_SITUACAO"),
                                    .Item("DSC_CLASSIFICACAO").ToString,
                                    .Item("PER_NACIONAL"),
                                    .Item("PER_ESTADUAL"),
                                    .Item("PER_MUNICIPAL"),
                                    .Item("DSC_FONTE").ToString,
                                    .Item("DSC_CHAVE").ToString,
                                    .Item("COD_ORIGEM").ToString,
                                    .Item("COD_MVA").ToString,
                                    String.Empty,
                                    .Item("COD_PIS").ToString,
                                    .Item("PER_PIS").ToString,
                                    .Item("COD_COFINS").ToString,
                                    .Item("PER_COFINS").ToString,
                                    .Item("DSC_CEST").ToString,
                                    .Item("FLAG_KIT").ToString,
                                    .Item("FLAG_MAXIMO").ToString,
                                    .Item("DESCONTO_MAXIMO"),
                                    .Item("PORCENTO_DESCONTO"),
                                    .Item("FLAG_DESCONTO").ToString,
                                    .Item("PER_DESCONTO"),
                                    .Item("FLAG_CONTROLE").ToString,
                                    .Item("COD_MS").ToString,
                                    .Item("COD_RECEITUARIO").ToString,
                                    .Item("COD_LINHA_PRODUTO").ToString,
                                    .Item("CURVA_ABCQ").ToString,
                                    .Item("CURVA_ABCV").ToString,
                                    .Item("CURVA_RANKQ").ToString,
                                    .Item("CURVA_RANKV").ToString,
                                    .Item("COD_ENDERECO_PRODUTO").ToString,
                                    .Item("PER_MARGEM"),
                                    .Item("NRO_TROCA").ToString,
                                    .Item("QTD_UTILIZACAO_DIA"),
                                    String.Empty, String.Empty,
                                    .Item("NRO_LOTE").ToString,
                                    .Item("DTA_VENCIMENTO").ToString,
                                    .Item("DTA_FABRICACAO").ToString,
                                    .Item("NRO_CRM").ToString,
                                    sDtaRecAux,
                                    .Item("COD_CID").ToString,
                                    .Item("COD_TIPO_DOCUMENTO").ToString,
                                    .Item("COD_ORGAO").ToString,
                                    .Item("DSC_PACIENTE").ToString,
                                    .Item("NRO_DOCUMENTO").ToString,
                                    .Item("COD_UF").ToString,
                                    .Item("NRO_IDADE").ToString,
                                    .Item("FLG_SEXO").ToString,
                                    .Item("FLG_PROLONGADO").ToString,
                                    .Item("DSC_COMPRADOR").ToString,
                                    .Item("DSC_NOTIFICACAO").ToString,
                                    .Item("QTD_RECEITA"),
                                    .Item("IDE_RECEITA").ToString,
                                    .Item("NRO_CEP".ToString),
                                    .Item("NOME_LOGRADOURO").ToString,
                                    .Item("NRO_IMOVEL").ToString,
                                    .Item("BAIRRO").ToString,
                                    .Item("MUNICIPIO").ToString,
                                    .Item("NRO_FONE").ToString,
                                    .Item("COD_CLIENTE").ToString,
                                    .Item("COD_DEPENDENTE").ToString,
                                    .Item("DSC_OBSERVACAO").ToString,
                                    Nothing,
                                    "",
                                    "",
                                    .Item("COD_FABRICANTE").ToString,
                                    .Item("DSC_FANTASIA").ToString,
                                    .Item("DSC_ENDERECO_PRODUTO").ToString.Trim,
                                    .Item("QTD_IMPRIME"),
                                    .Item("NRO_MOVIMENTACAO").ToString,
                                    .Item("DTA_MOVIMENTACAO").ToString,
                                    .Item("DSC_TECNICO").ToString.ToUpper,
                                    .Item("PER_REDUCAO"),
                                    If(bVersao, .Item("DSC_OBSERVACAO_INTEGRACAO"), ""),
                                    If(bVersao, .Item("DSC_NFE_MENSAGEM"), ""),
                                    If(bVersao, .Item("NRO_CFOP_INTEGRACAO"), ""),
                                    String.Empty, .Item("VALOR_SUBSTITUICAO_RETIDA"),
                                    .Item("VALOR_ICMS_RETIDA"),
                                    .Item("VALOR_ICMS_SUBSTITUTO"))
                Else
                    ' Non-prescription row, identical to the branch above except in two places.
                    ' The final-value column takes the stored VLR_LIQUIDO instead of vlrBaseAux.
                    ' The prescription positions after NRO_CRM are Nothing, with 0 for the
                    ' prescription quantity. NRO_CRM is still copied from the row, whereas
                    ' AlimentaGridItens leaves it empty in its non-prescription row.
                    dgvAux.Rows.Add((dgvAux.Rows.Count + 1),
                                    .Item("COD_TIPO_PRODUTO").ToString.ToUpper,
                                    .Item("COD_PRODUTO"),
                                    .Item("DSC_PRODUTO").ToString.ToUpper,
                                    .Item("COD_UNIDADE").ToString,
                                    .Item("COD_TRIBUTACAO").ToString,
                                    String.Empty,
                                    .Item("STS_ITEM_ORCAMENTO"),
                                    .Item("QTA_ESTOQUE"),
                                    .Item("QTA_EMBALAGEM"),
                                    .Item("VALOR_PMU"),
                                    .Item("VALOR_COMPRA"),
                                    objAUX.FormatDec(vlrBase, ProPublicas.iCasasVlr, True),
                                    objAUX.FormatDec(vlrBase, ProPublicas.iCasasVlr, True),
                                    objAUX.FormatDec(dQtd, ProPublicas.iCasasQtd, True),
                                    objAUX.FormatDec(vlrLista, 2, True),
                                     IIf(.Item("VLR_DESC_3") > 0, "*", String.Empty),
                                     .Item("COD_PROMOCAO").ToString.Trim,
                                     .Item("FLAG_TABELA").ToString.Trim,
                                     IIf(dPerDescontoT > 0,
                                        CDec(objAUX.FormatDec(CStr(dPerDescontoT), 2, True)),
                                        String.Empty),
                                    IIf(dPerDescontoT > 0,
                                        CDec(objAUX.FormatDec(CStr(dPerDescontoT), 2, True)),
                                        String.Empty),
                                    IIf(dVlrDesconto > 0, dVlrDesconto, String.Empty),
                                    IIf(dVlrDesconto > 0, dVlrDesconto, String.Empty),
                                    iSeq,
                                    .Item("PER_DESC_1"),
                                    .Item("PER_DESC_2"),
                                    .Item("PER_DESC_3"),
                                    .Item("VLR_DESC_1"),
                                    .Item("VLR_DESC_2"),
                                    .Item("VLR_DESC_3"),
                                    CDec(objAUX.FormatDec(CStr(.Item("VLR_LIQUIDO")), 2, True)),
                                    .Item("COD_VENDEDOR").ToString.Trim,
                                    .Item("COD_ADMINISTRADOR").ToString.Trim,
                                    .Item("VLR_REEMBOLSO"),
                                    .Item("COD_CFOP").ToString.Trim,
                                    .Item("DSC_CFOP").ToString.Trim,
                                    .Item("VLR_IPI"),
                                    .Item("PER_TRIBUTACAO"),
                                    .Item("COD_SITUACAO").ToString,
                                    .Item("PER_SITUACAO"),
                                    .Item("DSC_CLASSIFICACAO").ToString,
                                    .Item("PER_NACIONAL"),
                                    .Item("PER_ESTADUAL"),
                                    .Item("PER_MUNICIPAL"),
                                    .Item("DSC_FONTE").ToString,
                                    .Item("DSC_CHAVE").ToString,
                                    .Item("COD_ORIGEM").ToString,
                                    .Item("COD_MVA").ToString,
                                    String.Empty,
                                    .Item("COD_PIS").ToString,
                                    .Item("PER_PIS").ToString,
                                    .Item("COD_COFINS").ToString,
                                    .Item("PER_COFINS").ToString,
                                    .Item("DSC_CEST").ToString,
                                    .Item("FLAG_KIT").ToString,
                                    .Item("FLAG_MAXIMO").ToString,
                                    .Item("DESCONTO_MAXIMO"),
                                    .Item("PORCENTO_DESCONTO"),
                                    .Item("FLAG_DESCONTO").ToString,
                                    .Item("PER_DESCONTO"),
                                    .Item("FLAG_CONTROLE").ToString,
                                    .Item("COD_MS").ToString,
                                    .Item("COD_RECEITUARIO").ToString,
                                    .Item("COD_LINHA_PRODUTO").ToString,
                                    .Item("CURVA_ABCQ").ToString,
                                    .Item("CURVA_ABCV").ToString,
                                    .Item("CURVA_RANKQ").ToString,
                                    .Item("CURVA_RANKV").ToString,
                                    .Item("COD_ENDERECO_PRODUTO").ToString,
                                    .Item("PER_MARGEM"),
                                    .Item("NRO_TROCA").ToString,
                                    .Item("QTD_UTILIZACAO_DIA"),
                                    String.Empty, String.Empty,
                                    .Item("NRO_LOTE").ToString,
                                    .Item("DTA_VENCIMENTO").ToString,
                                    .Item("DTA_FABRICACAO").ToString,
                                    .Item("NRO_CRM").ToString,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     0,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing,
                                     Nothing, Nothing, Nothing, Nothing, Nothing, "", "",
                                    .Item("COD_FABRICANTE").ToString,
                                    .Item("DSC_FANTASIA").ToString,
                                    .Item("DSC_ENDERECO_PRODUTO").ToString.Trim,
                                    .Item("QTD_IMPRIME"),
                                    .Item("NRO_MOVIMENTACAO").ToString,
                                    .Item("DTA_MOVIMENTACAO").ToString,
                                    .Item("DSC_TECNICO").ToString.ToUpper,
                                    .Item("PER_REDUCAO"),
                                    If(bVersao, .Item("DSC_OBSERVACAO_INTEGRACAO"), ""),
                                    If(bVersao, .Item("DSC_NFE_MENSAGEM"), ""),
                                    If(bVersao, .Item("NRO_CFOP_INTEGRACAO"), ""),
                                    String.Empty, .Item("VALOR_SUBSTITUICAO_RETIDA"),
                                    .Item("VALOR_ICMS_RETIDA"),
                                    .Item("VALOR_ICMS_SUBSTITUTO"))
                End If
            End With
            ' Moves focus to the quantity cell, column 14, of the last row by index, as
            ' AlimentaGridItens does, before the sort below.
            dgvAux.CurrentCell() = dgvAux.Rows(dgvAux.Rows.Count - 1).Cells(14)
            'faz a ordenação do grid 
            If dgvAux.Rows.Count > 1 Then
                ' The descending sort on the sequence column puts the highest number first. This
                ' row was numbered row count plus one, so a grid of 4 rows gives it 5 and it sorts
                ' to the top.
                dgvAux.Sort(dgvAux.Columns(0),
                            System.ComponentModel.ListSortDirection.Descending)
            End If
            ' Set only after the row is added and the grid is sorted.
            AlimentaGridItensF3 = True
        Catch ex As Exception
            ' Wraps the failure in a plain Exception whose message is "Erro AlimentaGridItens", a
            ' line break and the original message. No InnerException is attached, so the original
            ' type and stack trace are not kept.
            Throw New Exception("Erro AlimentaGridItens" & vbCrLf & ex.Message)
        End Try
    End Function
#End Region


End Class
