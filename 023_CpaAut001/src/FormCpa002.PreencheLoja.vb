' Loads product rows into ProdutosDataGridView, either every row of the _dtProduto table or the
' single search result in _drProduto, and computes a purchase suggestion for each row through
' CalcularSugestaoCompra. In the table pass, the code of each product that is shown is also
' collected into the caller's sbProd builder as a quoted, comma-separated list. A wait dialog is
' kept in _oMsg while the rows are built. The grid is enabled only while it is being filled, and
' it ends disabled whether or not the fill fails.
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports FormCom001
Imports Sel001
Imports System.ComponentModel
Imports System.Text
Imports ZenreRa

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bPesquisa chooses the source: False walks all of _dtProduto, True adds only _drProduto.
    ''' dRestore is used only in the True branch, where a nonzero value replaces the computed
    ''' suggestion. sbProd is changed only in the False branch.
    ''' </summary>
    Private Sub Preencher_Loja(ByVal bPesquisa As Boolean, ByRef sbProd As StringBuilder,
                               Optional ByVal dRestore As Decimal = 0)

        ' Carries the inputs into CalcularSugestaoCompra and is read back afterwards for the
        ' suggestion and the adjusted minimum stock, demand and pending values.
        Dim cfSugestao As ProPublicas.CalcSugestao

        Dim cfValorCompra As Decimal = 0.0
        Dim cfValorTotal As Decimal = 0.0

        Dim cfSugestaoCalc As Decimal = 0.00
        Dim cfPendente As Decimal = 0.00
        Dim cfSugestaoReal As Decimal = 0.00
        Dim cfEstMin As Decimal = 0.00
        Dim cfDemInf As Decimal = 0.00
        Dim cfDemCalc As Decimal = 0.00
        Dim cfQtdVenda As Decimal = 0.00
        Dim cfQtdOrc As Decimal = 0.00

        ' These locals and the ones above are declared once and reused for every product, so each
        ' branch below assigns them again per row and does not rely on these initial values.
        Dim cfDTA_ULTIMA_COMPRA As String = New String(String.Empty)
        Dim cfDTA_ULTIMA_VENDA As String = New String(String.Empty)
        Dim cfDSC_PRODUTO As String = New String(String.Empty)

        Dim cfSugMaq As Boolean = False

        ' Decimal places for the suggestion-related cells. It is handed to CalcularSugestaoCompra,
        ' and the search branch formats with whatever value it holds after that call.
        Dim cfCASAS As Integer = 0

        Try

            ' A new alert form is created on each call and shown modeless, owned by this form. The
            ' Finally block closes it through FechaShowAndNull.
            _oMsg = New FrmShowAlert

            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()
            _oMsg.Show(Me)

            ' Desenhar is called only while the grid has no columns. Rows.Add with a value array
            ' places each value into an existing column by position, so the columns must be there
            ' first.
            If ProdutosDataGridView.Columns.Count <= 0 Then
                _oMsg.lblMSG.Text = "Atualizando Dados da Tela..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                Desenhar()
            End If

            cfCASAS = 0

            With ProdutosDataGridView.Rows

                ' Enabled only for the length of the fill. The Finally block turns it off again,
                ' so after any call the grid is left disabled.
                ProdutosDataGridView.Enabled = True

                If bPesquisa = False Then

                    ' With zero rows in _dtProduto the loop body never runs, no grid rows are
                    ' added and sbProd is left as it was.
                    For cfItem As Integer = 0 To (_dtProduto.Rows.Count - 1)

                        _oMsg.lblMSG.Text = "Produto " & cfItem
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        ' Lets the dialog repaint the product counter during a long loop. This
                        ' also means other window messages are handled in the middle of the fill.
                        Application.DoEvents()

                        ' A product is processed only when VerificaProduto returns False. The
                        ' search branch makes the same check, but passes True as the first
                        ' argument.
                        If VerificaProduto(False, _dtProduto.Rows(cfItem).Item("COD_PRODUTO").ToString) = False Then

                            cfSugestao = New ProPublicas.CalcSugestao With {
                                .dEstoque = _dtProduto.Rows(cfItem).Item("QTA_ESTOQUE"),
                                .dEmbalagem = _dtProduto.Rows(cfItem).Item("QTA_EMBALAGEM"),
                                .dPendente = _dtProduto.Rows(cfItem).Item("QTA_PENDENTE"),
                                .sCodUnidade = _dtProduto.Rows(cfItem).Item("COD_UNIDADE").ToString,
                                .iDias = _dtProduto.Rows(cfItem).Item("NRO_DIAS"),
                                .dQtdVenda = _dtProduto.Rows(cfItem).Item("QTD_VENDA"),
                                .dQtdOrcamento = _dtProduto.Rows(cfItem).Item("QTD_ORCAMENTO"),
                                .dDemCalc = _dtProduto.Rows(cfItem).Item("QTA_DEMANDA_CALCULADA"),
                                .dEstMin = _dtProduto.Rows(cfItem).Item("QTA_ESTOQUE_MINIMO"),
                                .dDemInf = _dtProduto.Rows(cfItem).Item("QTA_DEMANDA_INFORMADA")
                            }

                            ' The table pass always passes False as the fourth argument, where the
                            ' search branch passes _bForca.
                            CalcularSugestaoCompra(cfSugestao, cfCASAS, _bFalta, False, _sSugestao)

                            cfSugestaoCalc = cfSugestao.dSugestao
                            cfEstMin = cfSugestao.dEstMin
                            cfDemInf = cfSugestao.dDemInf
                            cfDemCalc = cfSugestao.dDemCalc
                            cfPendente = cfSugestao.dPendente

                            ' In this branch the real suggestion equals the computed one. It is
                            ' stored in its own cell, while the search branch stores 0 there.
                            cfSugestaoReal = cfSugestaoCalc

                            cfQtdVenda = _dtProduto.Rows(cfItem).Item("QTD_VENDA")
                            cfQtdOrc = _dtProduto.Rows(cfItem).Item("QTD_ORCAMENTO")

                            ' A null date gives an empty string. Without the Else, a date left
                            ' over from the previous product would be shown on this row.
                            If _dtProduto.Rows(cfItem).Item("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                                cfDTA_ULTIMA_COMPRA = objDATA.DToCT(CDate(_dtProduto.Rows(cfItem).Item("DTA_ULTIMA_COMPRA").ToString))
                            Else
                                cfDTA_ULTIMA_COMPRA = String.Empty
                            End If

                            If _dtProduto.Rows(cfItem).Item("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                                cfDTA_ULTIMA_VENDA = objDATA.DToCT(CDate(_dtProduto.Rows(cfItem).Item("DTA_ULTIMA_VENDA").ToString))
                            Else
                                cfDTA_ULTIMA_VENDA = String.Empty
                            End If

                            ' A row is added when the suggestion is positive. It is also added
                            ' when there were sales and _sSugestao is "N", so in that mode
                            ' products with a zero or negative suggestion still appear.
                            If cfSugestaoCalc > 0 OrElse (cfSugestao.dQtdVenda > 0 AndAlso _sSugestao = "N") Then

                                ' Codes are stored wrapped in single quotes, so the search includes
                                ' the quotes. A negative result therefore means the code
                                ' is not listed yet.
                                If sbProd.ToString.Trim <> String.Empty AndAlso sbProd.ToString.IndexOf("'" & _dtProduto.Rows(cfItem).Item("COD_PRODUTO").ToString & "'") < 0 Then
                                    ' A comma is written only before a new code and never before
                                    ' the first one. Adding A and then B gives 'A', a line break,
                                    ' then ,'B' and another line break. A code that is already
                                    ' listed adds nothing.
                                    sbProd.Append(",")
                                End If

                                ' AppendLine puts a line break after each quoted code, so the
                                ' separators end up at the start of the following line.
                                If sbProd.ToString.IndexOf("'" & _dtProduto.Rows(cfItem).Item("COD_PRODUTO").ToString & "'") < 0 Then
                                    sbProd.AppendLine("'" & _dtProduto.Rows(cfItem).Item("COD_PRODUTO").ToString & "'")
                                End If

                                cfValorCompra = _dtProduto.Rows(cfItem).Item("VALOR_COMPRA")
                                ' The line total is unit cost times the computed suggestion. For
                                ' example, 2.50 times 4 gives 10.00.
                                cfValorTotal = (cfValorCompra * cfSugestaoCalc)
                                ' Flags whether the row holds a positive suggestion computed for
                                ' it. When the row passed only because of the sales condition, the
                                ' flag is False.
                                cfSugMaq = cfSugestaoCalc > 0

                                ' The technical description is used only when _bTecnica is set and
                                ' that field is non-empty. Otherwise the normal description is
                                ' used.
                                If _bTecnica AndAlso _dtProduto.Rows(cfItem).Item("DSC_TECNICO").ToString <> String.Empty Then
                                    cfDSC_PRODUTO = _dtProduto.Rows(cfItem).Item("DSC_TECNICO").ToString
                                Else
                                    cfDSC_PRODUTO = _dtProduto.Rows(cfItem).Item("DSC_PRODUTO").ToString
                                End If

                                ' The values fill the columns in order, so the description lands
                                ' in column 0. The row number is Rows.Count + 1, read before the
                                ' add, so the first row gets 1. The last cell is QTD_ENCOMENDA
                                ' only when _bFalta is set, otherwise 0.
                                .Add(New Object() {cfDSC_PRODUTO, objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("QTA_PENDENTE"), ProPublicas.iCasasQtd, True), objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True),
                                                  objAUX.FormatDec(cfEstMin, ProPublicas.iCasasQtd, True), objAUX.FormatDec(cfDemInf, ProPublicas.iCasasQtd, True), objAUX.FormatDec(cfDemCalc, ProPublicas.iCasasQtd, True), objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True),
                                                  Convert.ToDecimal(objAUX.FormatDec(cfSugestaoCalc, ProPublicas.iCasasQtd, True)), Convert.ToDecimal(objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(cfValorTotal, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("QTA_EMBALAGEM"), ProPublicas.iCasasQtd, True)),
                                                  Convert.ToDecimal(objAUX.FormatDec(cfPendente, ProPublicas.iCasasQtd, True)), _dtProduto.Rows(cfItem).Item("DSC_LINHA_PRODUTO").ToString,
                                                  _dtProduto.Rows(cfItem).Item("DSC_FANTASIA").ToString, _dtProduto.Rows(cfItem).Item("TRIBUTACAO"), objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("PER_MARGEM"), ProPublicas.iCasasVlr, True),
                                                  _dtProduto.Rows(cfItem).Item("DSC_ATRIBUTO_1").ToString, _dtProduto.Rows(cfItem).Item("DSC_ATRIBUTO_2").ToString, _dtProduto.Rows(cfItem).Item("CURVA_ABCQ").ToString,
                                                  _dtProduto.Rows(cfItem).Item("CURVA_ABCV").ToString, _dtProduto.Rows(cfItem).Item("CURVA_RANKQ").ToString, _dtProduto.Rows(cfItem).Item("CURVA_RANKV").ToString,
                                                  cfDTA_ULTIMA_COMPRA, cfDTA_ULTIMA_VENDA, objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("VALOR_COMPRA"), ProPublicas.iCasasVlr, True), objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("VALOR_VENDA"), ProPublicas.iCasasVlr, True),
                                                  _dtProduto.Rows(cfItem).Item("COD_TRIBUTACAO"), _dtProduto.Rows(cfItem).Item("COD_PRODUTO").ToString(), ProdutosDataGridView.Rows.Count + 1,
                                                  objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("QTA_FALTA"), ProPublicas.iCasasQtd, True), objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("VALOR_PMU"), ProPublicas.iCasasVlr, True), cfSugMaq, cfSugestaoReal,
                                                  objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("QTA_DEMANDA_INFORMADA"), 4, True), objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("QTA_DEMANDA_CALCULADA"), 4, True), _dtProduto.Rows(cfItem).Item("NRO_DIAS"),
                                                  objAUX.FormatDec(_dtProduto.Rows(cfItem).Item("QTA_ESTOQUE_MINIMO"), 4, False), objAUX.FormatDec(cfQtdOrc, ProPublicas.iCasasQtd, True), objAUX.FormatDec(cfQtdVenda, ProPublicas.iCasasQtd, True), _dtProduto.Rows(cfItem).Item("COD_UNIDADE").ToString,
                                                  If(_bFalta = True, _dtProduto.Rows(cfItem).Item("QTD_ENCOMENDA"), 0)})
                            End If

                        End If

                    Next cfItem

                Else

                    If VerificaProduto(True, _drProduto.Item("COD_PRODUTO").ToString) = False Then

                        ' The search result has no sales period in this call, so the days are
                        ' fixed at 1 and the sales and quote quantities are set to 0 before the
                        ' suggestion is computed.
                        cfSugestao = New ProPublicas.CalcSugestao With {
                            .dEstoque = _drProduto.Item("QTA_ESTOQUE"),
                            .dEmbalagem = _drProduto.Item("QTA_EMBALAGEM"),
                            .dPendente = _drProduto.Item("QTA_PENDENTE"),
                            .sCodUnidade = _drProduto.Item("COD_UNIDADE").ToString,
                            .iDias = 1,
                            .dQtdVenda = 0,
                            .dQtdOrcamento = 0,
                            .dDemCalc = _drProduto.Item("QTA_DEMANDA_CALCULADA"),
                            .dEstMin = _drProduto.Item("QTA_ESTOQUE_MINIMO"),
                            .dDemInf = _drProduto.Item("QTA_DEMANDA_INFORMADA")
                        }

                        CalcularSugestaoCompra(cfSugestao, cfCASAS, _bFalta, _bForca, _sSugestao)

                        cfSugestaoCalc = cfSugestao.dSugestao
                        cfEstMin = cfSugestao.dEstMin
                        cfDemInf = cfSugestao.dDemInf
                        cfDemCalc = cfSugestao.dDemCalc
                        cfPendente = cfSugestao.dPendente

                        cfValorCompra = _drProduto.Item("VALOR_COMPRA")
                        cfValorTotal = 0

                        ' The override is applied before the clamp below. A restore value of 3
                        ' replaces a computed -2 with 3. A restore value of -1 ends up as 0, just
                        ' like a computed -2 with no restore.
                        If dRestore <> 0 Then
                            cfSugestaoCalc = dRestore
                        End If
                        If cfSugestaoCalc < 0 Then
                            cfSugestaoCalc = 0
                        End If

                        ' The flag is set only after the override and the clamp, so a restored
                        ' positive quantity also marks the row.
                        cfSugMaq = cfSugestaoCalc > 0

                        If _drProduto.Item("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                            cfDTA_ULTIMA_COMPRA = objDATA.DToCT(CDate(_drProduto.Item("DTA_ULTIMA_COMPRA").ToString))
                        Else
                            cfDTA_ULTIMA_COMPRA = String.Empty
                        End If

                        If _drProduto.Item("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                            cfDTA_ULTIMA_VENDA = objDATA.DToCT(CDate(_drProduto.Item("DTA_ULTIMA_VENDA").ToString))
                        Else
                            cfDTA_ULTIMA_VENDA = String.Empty
                        End If

                        ' The total uses the final quantity after restore and clamp. For example,
                        ' a unit cost of 5 with a restore of 3 gives 15.
                        cfValorTotal = (cfValorCompra * cfSugestaoCalc)

                        If _bTecnica AndAlso _drProduto.Item("DSC_TECNICO").ToString <> String.Empty Then
                            cfDSC_PRODUTO = _drProduto.Item("DSC_TECNICO").ToString
                        Else
                            cfDSC_PRODUTO = _drProduto.Item("DSC_PRODUTO").ToString
                        End If

                        ' The cell order matches the table pass, but the minimum, informed and
                        ' computed demand and suggestion cells use cfCASAS. Shortage, real
                        ' suggestion, quote and sales cells are 0, days are 1, demand is formatted
                        ' to 3 places and PER_MARGEM is passed unformatted.
                        .Add(New Object() {cfDSC_PRODUTO, objAUX.FormatDec(_drProduto.Item("QTA_PENDENTE"), ProPublicas.iCasasQtd, True), objAUX.FormatDec(_drProduto.Item("QTA_ESTOQUE"), ProPublicas.iCasasQtd, True),
                                          objAUX.FormatDec(cfEstMin, cfCASAS, True), objAUX.FormatDec(cfDemInf, cfCASAS, True), objAUX.FormatDec(cfDemCalc, cfCASAS, True), Convert.ToDecimal(objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True)),
                                          Convert.ToDecimal(objAUX.FormatDec(cfSugestaoCalc, cfCASAS, True)), Convert.ToDecimal(objAUX.FormatDec(cfValorCompra, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(cfValorTotal, ProPublicas.iCasasVlr, True)), Convert.ToDecimal(objAUX.FormatDec(_drProduto.Item("QTA_EMBALAGEM"), ProPublicas.iCasasQtd, True)),
                                          Convert.ToDecimal(objAUX.FormatDec(cfPendente, ProPublicas.iCasasQtd, True)), _drProduto.Item("DSC_LINHA_PRODUTO").ToString, _drProduto.Item("DSC_FANTASIA").ToString,
                                          _drProduto.Item("TRIBUTACAO"), _drProduto.Item("PER_MARGEM"), _drProduto.Item("DSC_ATRIBUTO_1").ToString, _drProduto.Item("DSC_ATRIBUTO_2").ToString, _drProduto.Item("CURVA_ABCQ").ToString,
                                          _drProduto.Item("CURVA_ABCV").ToString, _drProduto.Item("CURVA_RANKQ").ToString, _drProduto.Item("CURVA_RANKV").ToString, cfDTA_ULTIMA_COMPRA,
                                          cfDTA_ULTIMA_VENDA, objAUX.FormatDec(_drProduto.Item("VALOR_COMPRA"), ProPublicas.iCasasVlr, True), objAUX.FormatDec(_drProduto.Item("VALOR_VENDA"), ProPublicas.iCasasVlr, True), _drProduto.Item("COD_TRIBUTACAO"), _drProduto.Item("COD_PRODUTO").ToString, ProdutosDataGridView.Rows.Count + 1,
                                          0, objAUX.FormatDec(_drProduto.Item("VALOR_PMU"), ProPublicas.iCasasVlr, True), cfSugMaq, 0, objAUX.FormatDec(_drProduto.Item("QTA_DEMANDA_INFORMADA"), 3, True),
                                          objAUX.FormatDec(_drProduto.Item("QTA_DEMANDA_CALCULADA"), 3, True), 1, objAUX.FormatDec(_drProduto.Item("QTA_ESTOQUE_MINIMO"), 4, False),
                                          0, 0, _drProduto.Item("COD_UNIDADE").ToString, If(_bFalta = True, _drProduto.Item("QTD_ENCOMENDA"), 0)})
                    End If

                    ' Only this branch sorts, and it sorts by column 0, which is the product
                    ' description.
                    If ProdutosDataGridView.RowCount > 0 Then
                        ProdutosDataGridView.Sort(ProdutosDataGridView.Columns(0), ListSortDirection.Ascending)
                    End If

                End If

            End With

        Catch ex As Exception
            ' Any exception ends the fill at that point. Rows added before the error stay in the
            ' grid, and the message is shown over this form.
            MessageBox.Show(Me, ex.Message, "Erro Preencher_Loja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' Runs on both success and error, so the wait dialog never stays open after the call.
            FechaShowAndNull(_oMsg)

            If ProdutosDataGridView.Enabled Then
                ProdutosDataGridView.Enabled = False
            End If
        End Try

    End Sub

End Class
