' Works out item-level and cashier-level discounts for the sales screen. It clamps percentages to
' the product-line limit, computes a percentage from a price change, and asks AutorizaDesconto for
' approval when a limit is exceeded. PreencheDescontoItem picks the item discount source by
' priority: promotion row, then customer discount, then the product's own discount. It then passes
' the chosen percentage to Desconto.Rtdsc002 for the final per-unit value. All four routines
' report results through ByRef parameters and wrap any exception in a new one prefixed with the
' routine's name.
Imports Conexao
Imports Conexao.SQL
Imports Auxiliares
Imports Auxiliares.Constantes
Imports System.Data.SqlClient
Imports Almevik
Imports Almevik.clsTabelas

Partial Public Class FuncoesClass


#Region "Funções Nova Tela de Venda"
    ''' <summary>
    ''' Runs when a typed discount exceeds dPerLinha. Choosing Ok clamps dPerDesc to the line limit.
    ''' Choosing Autoriza asks AutorizaDesconto instead, and a refusal sets dPerDesc to 0 and
    ''' PermiteDesconto to False. Returns True on every path that does not throw.
    ''' </summary>
    Private Shared Function PermiteLinha(ByVal wtela As IWin32Window, ByVal bCheck As Boolean, ByVal ocomando As GenericCommand, ByVal sNroVenda As String,
                                            ByVal sCaixa As String, ByRef dPerDesc As Decimal, ByRef sCodProduto As String, ByVal dPerLinha As Decimal, ByRef PermiteDesconto As Boolean) As Boolean
        Dim msg As New SMessages
        Try
            Dim bRetorno As Boolean = False
            ' Starts as allowed; only a refused authorization turns it off.
            PermiteDesconto = True
            Dim Msgretorno As DialogResult = msg.SvMsgBox("Atenção", "Desconto Informado Maior Que o Permitido Para a Linha Do Produto (" & objAUX.FormatDec(dPerLinha, 2, True) & "%)!",
                       MessageBoxIcon.Question, "OK;Yes;", "Ok;Autoriza;", wtela, DialogResult.OK, Drawing.ContentAlignment.MiddleCenter)
            If Msgretorno = DialogResult.OK Then
                dPerDesc = dPerLinha
                bRetorno = True
            Else
                If Not AutorizaDesconto(wtela, dPerDesc, bCheck, ocomando, sNroVenda.Trim, sCaixa, False,
                               sCodProduto, Nothing, False, False) Then
                    dPerDesc = Nothing
                    bRetorno = True
                    PermiteDesconto = False
                Else
                    bRetorno = True
                End If
            End If
            Return bRetorno

        Catch ex As Exception
            Throw New Exception("Erro PermiteLinha" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Fills dPerDesc, dVlrDesc and sCodPromo for one item. The first matching branch wins:
    ''' promotion, customer, then the product's dated or undated discount. Otherwise bDescDig is set
    ''' and the incoming dPerDesc is kept.
    ''' </summary>
    Public Shared Sub PreencheDescontoItem(ByRef dPerDesc As Decimal, ByRef dVlrDesc As Decimal, ByRef sCodPromo As String, ByVal drProd As DataRow,
                                             ByVal drPrdPromo As DataRow, dQtd As Decimal, ByRef bDescDig As Boolean, EnumTipoDesconto As Desconto.TipoDesconto,
                                             drCliente As DataRow, drvendedor As DataRow)

        Dim dVlrVenda As Decimal
        Dim retDesconto As New Desconto.strRetorno
        Dim dPerDescPromo As Decimal = 0
        Dim WDesconto As Decimal = 0
        Dim dRetVendaLinhaProd As Decimal = 0
        Dim dtLimitadorCliente As New DataTable
        Dim DrLimitadorCliente() As DataRow = Nothing
        Dim vErroDescMaximo As String = New String(String.Empty)
        Try
            bDescDig = False
            'DESCONTO POR PROMOCAO OU TABELA PROMOCIONAL NA ALTERACAO DE QUANTIDADE
            dVlrVenda = objAUX.FormatDec(drProd("VALOR_VENDA"), ProPublicas.iCasasVlr, True)
            If drPrdPromo IsNot Nothing Then
                sCodPromo = drPrdPromo("COD_PROMOCAO")
                ' A promotion row flagged Q sets only sCodPromo and leaves the incoming discount
                ' values untouched.
                If drPrdPromo("FLAG_TABELA") <> "Q" Then
                    ' The value discount is the sale price minus the promotional price, both
                    ' rounded to the configured value decimals.
                    dVlrDesc = dVlrVenda - Convert.ToDecimal(objAUX.FormatDec(drPrdPromo("VALOR_PROMO"), ProPublicas.iCasasVlr, True))
                    dPerDesc = objAUX.FormatDec(drPrdPromo("NRO_DESCONTO"), 4, True)
                End If
            ElseIf drCliente IsNot Nothing AndAlso drCliente("DESCONTO") IsNot DBNull.Value AndAlso drCliente("DESCONTO") > 0 AndAlso drCliente("DESCONTO") >= dPerDesc Then
                'VERIFICA DESCONTO DO CLIENTE
                dPerDesc = objAUX.FormatDec(drCliente("DESCONTO"), 2, True)
                If Not drProd Is Nothing AndAlso Not drvendedor Is Nothing Then
                    ' Looks up the seller's per-line limiters for the current store and keeps the
                    ' row matching this product's line.
                    dtLimitadorCliente = DadosVendedor(Nothing, drvendedor("COD_USUARIO_SISTEMA"), ProPublicas.sCodLoja)
                    If dtLimitadorCliente.Rows.Count > 0 Then
                        DrLimitadorCliente = dtLimitadorCliente.Select("COD_LINHA_PRODUTO = '" & drProd("COD_LINHA_PRODUTO").ToString & "'")
                    End If
                    If DrLimitadorCliente IsNot Nothing AndAlso DrLimitadorCliente.Length > 0 Then
                        dRetVendaLinhaProd = DrLimitadorCliente(0)("PER_LIMITADOR")
                    Else
                        ' With no matching line limiter, the limiter passed to PerDesc is 0.
                        dRetVendaLinhaProd = Nothing
                    End If
                    ' PerDesc receives the customer percentage and the product and seller limits,
                    ' and its result replaces dPerDesc.
                    dPerDesc = PerDesc(dPerDesc, drCliente, drProd("FLAG_MAXIMO").ToString() <> "N", drProd("DESCONTO_MAXIMO"), drvendedor("LIM_DESC_DIGITADO"), dRetVendaLinhaProd, drProd("FLAG_DESCONTO").ToString.ToUpper <> "N", drProd("PER_DESCONTO_LINHA"), vErroDescMaximo)

                End If
                ' Value discount per unit, for example price 100 at 5% gives 5.
                dVlrDesc = objAUX.FormatDec(dVlrVenda * dPerDesc / 100, ProPublicas.iCasasVlr, True)
                bDescDig = True
            ElseIf drProd("DTA_VALIDADE").ToString <> String.Empty AndAlso _oData.DToDT(drProd("DTA_VALIDADE")) >= _oData.DToDT(drEmpresa("DTA_FATURAMENTO").ToString) OrElse (drProd("DTA_VALIDADE").ToString = String.Empty AndAlso (drProd("PORCENTO_DESCONTO") > 0 OrElse drProd("VALOR_DESCONTO_1") > 0)) Then
                'DESCONTO POR PORCENTO
                If drProd("PORCENTO_DESCONTO") > 0 Then
                    dPerDesc = objAUX.FormatDec(drProd("PORCENTO_DESCONTO"), 2, True)
                    dVlrDesc = objAUX.FormatDec(dVlrVenda * dPerDesc / 100, ProPublicas.iCasasVlr, True)
                ElseIf drProd("VALOR_DESCONTO_1") > 0 Then
                    ' A fixed-value discount is taken as the difference between the sale price and
                    ' VALOR_DESCONTO_1.
                    dVlrDesc = objAUX.FormatDec(dVlrVenda - drProd("VALOR_DESCONTO_1"), ProPublicas.iCasasVlr, True)
                    dPerDesc = objAUX.FormatDec(((dVlrDesc / dVlrVenda) - 1) * 100, 2, True)
                    ' Keeps the stored percentage non-negative.
                    If dPerDesc < 0 Then dPerDesc = -dPerDesc
                End If
            Else
                'ENTRA NO COMANDO DA STORE PARA VERIFICAR O DESCONTO
                bDescDig = True
            End If
            ' Only a positive percentage reaches Rtdsc002, which fills retDesconto. Product
            ' discounts go in the WDesconto slot, while typed or customer discounts go in the
            ' dPerDescPromo slot.
            If dPerDesc > 0 Then
                If Not bDescDig Then
                    WDesconto = dPerDesc
                Else
                    dPerDescPromo = dPerDesc
                End If
                Desconto.Rtdsc002(dPerDescPromo, 0, WDesconto, 0, 0, dVlrVenda, EnumTipoDesconto, dQtd, 0, retDesconto)
                ' Promotions flagged F keep the value discount set earlier. Otherwise the total
                ' discount is divided by dQtd, so a zero quantity raises an error that is rethrown
                ' with the routine name.
                If drPrdPromo Is Nothing OrElse drPrdPromo("FLAG_TABELA") <> "F" Then
                    dVlrDesc = objAUX.FormatDec(retDesconto.dVlDescTotal / dQtd, ProPublicas.iCasasVlr, True)
                End If

            End If
        Catch ex As Exception
            Throw New Exception("Erro PreencheDescontoItem" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a cashier discount typed as a value against the net total held in sLiquido, and
    ''' rewrites both strings formatted.
    ''' </summary>
    Public Shared Sub VerificaDescCx(ByVal wTela As IWin32Window, ByRef sVlrDescCx As String, ByRef sLiquido As String,
                                        drCaixa As DataRow, ByRef dPDescCaixa As Decimal, ByRef dVDescCaixa As Decimal,
                                        sNroVda As String, oComando As GenericCommand)
        Dim dVlrDescCx As Decimal = 0
        Dim dVlr As Decimal = 0 'UTILIZADO PARA VALOR DE DESCONTO DO CAIXA
        Dim dPer As Decimal = 0 'UTILIZADO PARA % DE DESCONTO DO CAIXA
        Try
            ' Blank fields count as 0, so nothing is recalculated when no discount was typed.
            If sVlrDescCx.Trim <> String.Empty Then
                dVlrDescCx = Convert.ToDecimal(sVlrDescCx)
            End If
            If sLiquido.Trim <> String.Empty Then
                dVlr = Convert.ToDecimal(sLiquido)
            End If
            If dVlrDescCx > 0 Then
                ' A discount larger than the net total is rejected. This also covers a zero net
                ' total, which prevents the division below.
                If dVlrDescCx > dVlr Then
                    MessageBox.Show(wTela, "Desconto Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    dVlrDescCx = 0
                Else
                    ' For example, 10 off 200 gives 5%.
                    dPer = (dVlrDescCx / dVlr) * 100
                    'VERIFICA DESCONTO MÁXIMO
                    If dPer > drCaixa("PER_DESCONTO_MAXIMO") AndAlso Not AutorizaDesconto(wTela, dPer, True, oComando, sNroVda, drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, True, String.Empty, Nothing, False, False) Then
                        dPer = 0
                        dVlrDescCx = 0
                    Else
                        dVlr = dVlr - dVlrDescCx
                    End If
                End If
                ' Outputs are written even after a rejection, so the caller sees the zeroed
                ' discount.
                dPDescCaixa = objAUX.FormatDec(dPer, 2, True)
                dVDescCaixa = objAUX.FormatDec(dVlrDescCx, ProPublicas.iCasasVlr, True)
                sVlrDescCx = objAUX.FormatDec(dVDescCaixa, ProPublicas.iCasasVlr, True)
                sLiquido = objAUX.FormatDec(dVlr, ProPublicas.iCasasVlr, True)
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaDescCx" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Derives the discount percentage implied by lowering a price. For example, original 50 and
    ''' current 40 gives 40*100/50 = 80, so 20%. The percentage stays 0 when the prices are equal,
    ''' the current price is higher, or the original is not positive.
    ''' </summary>
    Public Shared Sub VerificaValor(ByVal dVlrOriginal As Decimal, ByVal dVlrAtual As Decimal, ByRef dPerDesc As Decimal)
        Try
            dPerDesc = 0
            If Not dVlrOriginal = dVlrAtual Then
                If dVlrOriginal > 0 Then
                    If dVlrAtual < dVlrOriginal Then
                        Dim dAux As Decimal = dVlrAtual * 100
                        dAux = dAux / dVlrOriginal
                        dAux = 100 - dAux
                        If dAux > 0 Then
                            dPerDesc = dAux
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaValor" & vbNewLine & ex.Message)
        End Try
    End Sub

#End Region

End Class
