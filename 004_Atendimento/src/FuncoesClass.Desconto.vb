' Decides and applies percentage discounts on sale items. DescontoMargem checks a discount against
' a minimum price built from the product's unit cost and gross margin. When that minimum is
' broken, it asks the operator and passes the sale to Autoriza with code 568. DescontoVda
' recomputes one product grid row: it clears the row's stored discounts, picks the discount type,
' lets PerDesc clamp the typed percent and reconciles it with kept promotion and line discounts.
' It then has Desconto.Rtdsc002 compute the values and writes percents, totals and net value back
' to fixed cell indexes. DescontoVda and PerDesc both read the shared drEmpresa row.
Imports System.Data.SqlClient
Imports Integracao
Imports Atendimento.Enumeradores
Imports ImpressoraFiscal.EnumsECF
Imports clsTEF
Imports System.Environment
Imports Auxiliares
Imports Integracao.Conexao
Imports Quitacao
Imports Entregas
Imports Administracao
Imports Conexao
Imports Almevik

Partial Public Class FuncoesClass

#Region "Desconto"
	''' <summary>
	''' Returns True when the discount may stand: bDescCusto is off, the product's line is listed,
	''' the discounted price stays at or above the minimum, or the operator picks Autoriza and
	''' Autoriza succeeds. Picking Ok returns False. Errors, including a zero package quantity or
	''' sale price, are rethrown with the method name in front.
	''' </summary>
	Public Shared Function DescontoMargem(wTela As IWin32Window, bCheck As Boolean, oComando As GenericCommand, sNroVenda As String, dDesconto As Decimal, bDescCusto As Boolean, dDescMargem As Decimal, sDescLinha As String, drProd As DataRow) As Boolean
		Dim sRetaux As String = String.Empty
		Dim sMsg As String = String.Empty
		Dim dCusto As Decimal, dLimite As Decimal, dMgbruta As Decimal, dMaxabs As Decimal, dVlrAutorizar As Decimal

		Dim bRetorno As Boolean

		Dim objMsg As New Auxiliares.SMessages

		Try
			bRetorno = True

            '****** desconto por margem bruta
            If bDescCusto Then
                ' A product whose line code occurs anywhere in the sDescLinha text (substring
                ' search) skips the margin check.
                If sDescLinha = String.Empty OrElse drProd("COD_LINHA_PRODUTO").ToString = String.Empty OrElse sDescLinha.IndexOf(drProd("COD_LINHA_PRODUTO").ToString) < 0 Then
                    ' Money value of the discount, since dDesconto is a percent of VALOR_VENDA.
                    dVlrAutorizar = objAUX.FormatDec(dDesconto * drProd("VALOR_VENDA") / 100, 2, True)
                    ' Unit cost is the package cost VALOR_PMU split over QTA_EMBALAGEM.
                    dCusto = drProd("VALOR_PMU") / drProd("QTA_EMBALAGEM")
                    dMgbruta = objAUX.FormatDec(dDescMargem / 100, 2, True)

                    ' The minimum price is cost plus the margin. Example: VALOR_VENDA 10, PMU 12,
                    ' QTA 2, margin 50 and discount 20 give cost 6.00, minimum 9.00, dVlrAutorizar
                    ' 2.00 and a discounted price of 8.00.
                    dLimite = objAUX.FormatDec(dCusto + (dCusto * dMgbruta), 2, True)
                    Dim dVlr As Decimal = objAUX.FormatDec(drProd("VALOR_VENDA"), 2, True)

                    ' Largest discount percent that still reaches the minimum; in the example (10
                    ' - 9) / 10 * 100 = 10.00.
                    dMaxabs = objAUX.FormatDec(((dVlr - dLimite) / dVlr) * 100, 2, True)

                    ''*- verifica se o preço de custo não esta maior ou igual ao preço de venda
                    Dim dValAux As Decimal = dVlr - dVlrAutorizar
                    ' With a margin set, the cost test runs first, so its message takes precedence
                    ' over the margin message.
                    If dDescMargem > 0 Then
                        If dCusto >= dValAux Then
                            sMsg = "Informação de Custo do Produto Supera Valor de Venda, Verifique !" & vbCrLf _
                            & "Custo R$ " & objAUX.FormatDec(dCusto, 2, True) & " Valor de Limite de Venda R$ " & objAUX.FormatDec(dLimite, 2, True)

                            ' Only the second button, Autoriza, maps to DialogResult.Yes; Ok
                            ' yields a False result.
                            bRetorno = objMsg.SvMsgBox("Atenção", sMsg, MessageBoxIcon.Question, "OK;Yes;", "Ok;Autoriza;", wTela, Windows.Forms.DialogResult.OK, ContentAlignment.MiddleCenter) = System.Windows.Forms.DialogResult.Yes

                            If bRetorno Then
                                Dim rssobre As DataRow = Nothing
                                Dim dRet As String = ""
                                Dim bExluitem As Boolean = False
                                Dim bentrada As Boolean = False
                                ' Authorization code 568 decides the final result.
                                bRetorno = FuncoesClass.Autoriza(568, bCheck, oComando, sNroVenda, "", rssobre, dRet, Nothing, bentrada, bExluitem)
                            End If

                            Return bRetorno
                        Else
                            ' In the example 8.00 < 9.00, so the operator is told the maximum
                            ' allowed is 10.00%.
                            If dValAux < dLimite Then
                                sMsg = " Desconto MAIOR que Margem Bruta: " & objAUX.FormatDec(dMgbruta * 100, 2, True) _
                               & "% Custo: R$ " & objAUX.FormatDec(dCusto, 2, True) & vbCrLf _
                               & " Valor Limite: R$ " & objAUX.FormatDec(dLimite, 2, True) _
                               & " Desconto Maximo Permitido: " & objAUX.FormatDec(dMaxabs, 2, True) & "%"

                                bRetorno = objMsg.SvMsgBox("Atenção", sMsg, MessageBoxIcon.Question, "OK;Yes;", "Ok;Autoriza;", wTela, Windows.Forms.DialogResult.OK, ContentAlignment.MiddleCenter) = System.Windows.Forms.DialogResult.Yes

                                If bRetorno Then
                                    Dim rssobre As DataRow = Nothing
                                    Dim dRet As String = ""
                                    Dim bentrada As Boolean = False
                                    Dim bExluitem As Boolean = False
                                    bRetorno = FuncoesClass.Autoriza(568, bCheck, oComando, sNroVenda, "", rssobre, dRet, Nothing, bExluitem, bentrada)
                                End If
                                Return bRetorno
                            Else
                                Return True
                            End If
                        End If
                    Else
                        ' With a zero margin dLimite equals dCusto, so this flags a discounted
                        ' price at or below cost.
                        If dLimite >= dValAux Then
                            sMsg = "Informação de Custo do Produto Supera Valor de Venda, Verifique !" & vbCrLf _
                       & "Custo R$ " & objAUX.FormatDec(dCusto, 2, True) & " Valor de Limite de Venda R$ " & objAUX.FormatDec(dLimite, 2, True)

                            bRetorno = objMsg.SvMsgBox("Atenção", sMsg, MessageBoxIcon.Question, "OK;Yes;", "Ok;Autoriza;", wTela, Windows.Forms.DialogResult.OK, ContentAlignment.MiddleCenter) = System.Windows.Forms.DialogResult.Yes

                            If bRetorno Then
                                Dim rssobre As DataRow = Nothing
                                Dim dRet As String = ""
                                Dim bentrada As Boolean = False
                                Dim bExluitem As Boolean = False
                                bRetorno = FuncoesClass.Autoriza(568, bCheck, oComando, sNroVenda, "", rssobre, dRet, Nothing, bentrada, bExluitem)
                            End If
                            Return bRetorno
                        Else
                            Return True
                        End If
                    End If
                Else
                    Return True
                End If
            Else
                Return True
            End If

        Catch ex As Exception
			Throw New Exception("Erro DescontoMargem" & vbCrLf & ex.Message)
		End Try
		Return bRetorno
	End Function

	''' <summary>
	''' Recomputes one row's discount from scratch. dPerDesconto is the typed percent, and bPorItem
	''' selects the item discount (cells 24/27) rather than the sale-level one (cells 25/28).
	''' strRetornoDesc receives Rtdsc002's result. dVlrDesconto2 accumulates the sale-level discount
	''' value. dDesc accumulates the change in row discount for the ECF case. dManteve reports the
	''' discount that was kept.
	''' </summary>
	Public Shared Sub DescontoVda(dPerDesconto As Decimal, bPorItem As Boolean, ByRef ProdutoDataGridView As Windows.Forms.DataGridViewRow, ByRef strRetornoDesc As Almevik.Desconto.strRetorno,
								 bCheck As Boolean, bAutoriza As Boolean, drCliente As DataRow, ByRef dVlrDesconto2 As Decimal,
								 dLimDig As Decimal, dLimLinha As Decimal, bEcf As Boolean, ByRef dDesc As Decimal, ByRef dManteve As Decimal)
		Dim sTipoDesconto As String = New String(Chr(32), 0)
		Dim sIdAcucli As String = New String(Chr(32), 0)
		Dim dDescAux1, dDescAux2, dPerc1, dPerDesc1, dPerc2, dPerDesc2, dMarca As Decimal
		Dim dVlEmb, dQtdOrig As Decimal
		Dim dVlTotSelecao As Decimal = 0.0
		Try
			With ProdutoDataGridView
				' Rows with an empty or zero quantity in cell 14, or marked "C" in cell 6, are
				' left untouched.
				If Convert.ToString(.Cells(14).Value).Trim <> String.Empty AndAlso Convert.ToDecimal(.Cells(14).Value) > 0 AndAlso .Cells(6).Value <> "C" Then
					dManteve = 0
					dQtdOrig = Convert.ToDecimal(.Cells(14).Value) 'quantidade original da venda
					dPerDesc1 = Convert.ToDecimal(.Cells(24).Value) 'desconto final por promocao
					dDescAux1 = Convert.ToDecimal(.Cells(27).Value) 'desconto final por linha

					' Clearing a sale-level discount in check mode with a zero percent drops the
					' previously typed product and line parts.
					If bCheck AndAlso dPerDesconto = 0 AndAlso Not bPorItem Then
						dPerc1 = 0
						dPerc2 = 0
					Else
						dPerc1 = Convert.ToDecimal(.Cells(25).Value) 'desconto informado por produto 
						dPerc2 = Convert.ToDecimal(.Cells(28).Value) 'desconto informado por linha
					End If

					dVlEmb = Convert.ToDecimal(.Cells(30).Value)  'valor de venda com desconto
					dMarca = Convert.ToDecimal(.Cells(12).Value) 'valor de venda original
					dVlEmb = Convert.ToDecimal(.Cells(30).Value) 'valor de venda com desconto
					AcertaValoresItem(dMarca, dQtdOrig, dVlEmb, Nothing, Nothing, Nothing)
					.Cells(30).Value = objAUX.FormatDec(dVlEmb, 2, True)
					' Row discount total before the reset; it is subtracted later so dDesc
					' receives only the change.
					dVlTotSelecao = ((dDescAux1 + Convert.ToDecimal(.Cells(28).Value)) + .Cells(29).Value) * dQtdOrig
					'Zerar o desconto de linha
					.Cells(24).Value = 0
					.Cells(25).Value = 0
					.Cells(27).Value = 0
					.Cells(28).Value = 0
					If .Cells(29).Value Is Nothing Then
						.Cells(29).Value = 0
						.Cells(26).Value = 0
					End If
					dMarca = Convert.ToDecimal(.Cells(12).Value)
					' Net value restarts from the undiscounted price times quantity.
					.Cells(30).Value = Arredondar("V", CDec(.Cells(12).Value), dQtdOrig, "", "S"c)

                    ' The discount type falls back from the client to the company and finally to
                    ' "1".
                    If drCliente IsNot Nothing AndAlso drCliente("COD_TIPO_DESCONTO").ToString.Trim <> String.Empty Then
                        sTipoDesconto = drCliente("COD_TIPO_DESCONTO").ToString.Trim
                    ElseIf drEmpresa IsNot Nothing AndAlso drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
                        sTipoDesconto = drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim
                    Else
                        sTipoDesconto = "1"
                    End If

                    If Not bAutoriza Then
                        ' PerDesc clamps the typed percent using the product flag and maximum
                        ' (cells 55/56) and the line flag and maximum (cells 58/59). Its last
                        ' parameter is ByRef, so PerDesc rewrites sTipoDesconto, resetting it to
                        ' "1" when the percent is not positive, before the Select below.
                        dPerDesconto = PerDesc(dPerDesconto, drCliente, (.Cells(55).Value.ToString.ToUpper <> "N"), .Cells(56).Value, dLimDig, dLimLinha, (.Cells(58).Value.ToString.ToUpper <> "N"), .Cells(59).Value, sTipoDesconto)
                    End If
					If dPerDesconto > 0 Then
						'1=Somente promocao 2=Somente preco 3=Maior desconto
						Select Case sTipoDesconto
							' Type 3 keeps an existing promotion, line or cell 26 discount and
							' drops the typed one.
							Case "3"
								If (dDescAux1 + dPerc2 + .Cells(26).Value) > 0 Then
									dPerDesconto = 0
									dManteve = dDescAux1 + dPerc2 + .Cells(29).Value
								End If
							Case "2"
								' Type 2 applies the typed percent only above the promotion and
								' cell 26 percents, while promotion, product and cell 26 together
								' stay below it. For example, typed 15 with promotion 5 leaves 10.
								' Otherwise the existing discount is kept.
								If (dPerDesc1 + dPerc1 + .Cells(26).Value) < dPerDesconto Then
									dPerDesconto = dPerDesconto - dPerDesc1 - .Cells(26).Value
								Else
									dPerDesconto = 0
									dManteve = dDescAux1 + dPerc2 + .Cells(29).Value
								End If
						End Select
					End If
					'---- Avalia percentual de desconto para aplicar no sku
					If Not bPorItem Then
						' Sale-level branch: a kept amount becomes a percent of the cell 12 price,
						' less what cell 29 already covers.
						If dPerDesconto = 0 Then
							If dManteve > 0 Then
								If .Cells(29).Value > 0 Then
									If .Cells(29).Value = dManteve Then
										dDescAux2 = dPerDesconto
										dPerc1 = dDescAux2
									Else
										' Example: kept 3.00, cell 29 at 1.00 and price 50 give (2
										' * 100) / 50 = 4.00%.
										dDescAux2 = dManteve - .Cells(29).Value
										dDescAux2 = objAUX.FormatDec((dDescAux2 * 100) / .Cells(12).Value, 2, True)
										dPerc1 = dDescAux2
									End If
								Else
									If Not bPorItem Then
										dDescAux2 = objAUX.FormatDec((dManteve * 100) / .Cells(12).Value, 2, True)
										dPerc1 = dDescAux2
										dPerDesc2 = 0
										dPerDesc1 = 0
										dDescAux1 = 0
									Else
										dPerDesc2 = objAUX.FormatDec((dManteve * 100) / .Cells(12).Value, 2, True)
										dPerDesc1 = dDescAux2
										dDescAux2 = 0
										dPerc1 = 0
										dPerc2 = 0
									End If
								End If
							End If
						Else
							dDescAux2 = dPerDesconto
							dPerc1 = dDescAux2
						End If
					Else
						' Item branch: a non-empty cell 32 blocks any item discount.
						If .Cells(32).Value.ToString.Trim = String.Empty Then
							If dManteve > 0 Then
								dPerDesc2 = objAUX.FormatDec((dManteve * 100) / .Cells(12).Value, 2, True)
								dPerDesc1 = dPerDesc2

								dDescAux2 = 0
								dPerc1 = 0
								dPerc2 = 0
							Else
								dPerDesc2 = dPerDesconto
								dPerDesc1 = dPerDesc2
							End If
						Else
							dPerDesc2 = 0
							dPerDesc1 = 0
						End If
					End If
					If drEmpresa("FLG_SOBRE_DESCONTO") = "S" Then
						If bPorItem Then
							dMarca = .Cells(12).Value - .Cells(29).Value
						Else
							dMarca = .Cells(12).Value - dDescAux1 - .Cells(29).Value
						End If
					End If

					strRetornoDesc = New Almevik.Desconto.strRetorno()
					' Rtdsc002 fills the fresh strRetornoDesc; only dVlDesc1 (item) or dVlDesc2
					' (sale) is read back.
					Desconto.Rtdsc002(dPerDesc2, dDescAux2, 0D, 0D, 0D, dMarca, sTipoDesconto, dQtdOrig, 0D, strRetornoDesc)


					If bPorItem Then
						dDescAux1 = strRetornoDesc.dVlDesc1
					Else
						dPerc2 = strRetornoDesc.dVlDesc2
					End If
					' A zero value clears its matching percent, so no percent is stored without a
					' value.
					If dDescAux1 = 0 Then
						dPerDesc1 = 0
					End If
					If dPerc2 = 0 Then
						dPerc1 = 0
					End If

					''----subtrai o desconto do sku antes de add no valor pago geral 
					If Not bPorItem Then
						' Only sale-level discounts add to the overall discount, as the unit value
						' times quantity.
						dVlrDesconto2 += (strRetornoDesc.dVlDesc2 * dQtdOrig)
					End If

					.Cells(24).Value = dPerDesc1
					.Cells(27).Value = dDescAux1
					.Cells(25).Value = dPerc1
					.Cells(28).Value = dPerc2
					' Cell 21 holds the row discount value and cell 19 the summed percent; cells
					' 22 and 20 are copies.
					.Cells(21).Value = objAUX.FormatDec((.Cells(27).Value + .Cells(28).Value + .Cells(29).Value) * dQtdOrig, ProPublicas.iCasasVlr, True)
					.Cells(22).Value = objAUX.FormatDec(.Cells(21).Value, 2, True)
					.Cells(19).Value = objAUX.FormatDec((.Cells(24).Value + .Cells(25).Value + .Cells(26).Value), 2, True)
					.Cells(20).Value = .Cells(19).Value
					DisplayBlankIfZero(ProdutoDataGridView)
					If bCheck Then
						' In check mode with ECF, dDesc receives only the difference from the
						' row's previous discount total.
						If bEcf Then
							dDesc = dDesc + (.Cells(21).Value - dVlTotSelecao)
						End If
					End If
					If .Cells(30).Value.ToString.Trim <> String.Empty Then
						.Cells(30).Value = objAUX.FormatDec((Convert.ToDecimal(.Cells(30).Value) - Convert.ToDecimal(.Cells(21).Value)), 2, True)
						' A fully discounted row keeps 0.01 as net value and takes 0.01 back from
						' the line discount value in cell 27.
						If .Cells(30).Value = 0 Then
							.Cells(30).Value = objAUX.FormatDec("0.01", ProPublicas.iCasasVlr, True)
							If .Cells(27).Value > 0 Then
								.Cells(27).Value -= 0.01
							End If
						End If
					End If
				End If
			End With
		Catch ex As Exception
			Throw New Exception("DescontoVda - " & vbCrLf & ex.Message)
		End Try
	End Sub
	''' <summary>
	''' Returns the percent that may be applied for the typed dDescDig. It checks, in order, the
	''' client's limiter, the client's no-overlap rule, the product and line maximums, then the
	''' seller limits; the first stage that sets bCalculado wins. A zero or negative input returns
	''' 0.
	''' </summary>
	Public Shared Function PerDesc(dDescDig As Decimal, drCliente As DataRow, bDescProd As Boolean, dMaxProd As Decimal, dDescVen As Decimal, dDescLVen As Decimal, bDescLinha As Boolean, dDescLinha As Decimal, ByRef sIdAcucli As String) As Decimal
		Dim bCalculado As Boolean = False
		Dim dPercDesc As Decimal = 0
		Try
			' sIdAcucli always starts as "1" and is replaced by the client or company type only
			' when a positive percent is typed.
			sIdAcucli = "1"
			If dDescDig > 0 Then
				If Not drCliente Is Nothing Then
					If drCliente("COD_TIPO_DESCONTO").ToString.Trim <> String.Empty Then
						sIdAcucli = drCliente("COD_TIPO_DESCONTO").ToString.Trim
					ElseIf drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
						sIdAcucli = drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim
					End If
					' Limiter "N" forbids the client discount. "L" caps at the client's DESCONTO.
					' "S" raises to DESCONTO when the typed percent is lower, so client 5 with
					' typed 3 gives 5. Other codes leave 0 and fall through.
					Select Case drCliente("COD_LIMITADOR_DESCONTO").ToString.Trim
						Case "N"
							bCalculado = True
							dPercDesc = 0
						Case "L"
							If dDescDig > drCliente("DESCONTO") Then
								dPercDesc = drCliente("DESCONTO")
							Else
								dPercDesc = dDescDig
							End If
						Case "S"
							If (dDescDig = 0 AndAlso drCliente("DESCONTO") > 0) OrElse (dDescDig < drCliente("DESCONTO")) Then
								dPercDesc = drCliente("DESCONTO")
							Else
								dPercDesc = dDescDig
							End If
					End Select
					If Not bCalculado Then
						' A no-overlap client needs both product and line to allow a discount,
						' otherwise 0. A positive line maximum below the typed percent is returned
						' directly; other cases fall through.
						If drCliente("COD_SOBREPOSICAO_DESCONTO").ToString.ToUpper.Trim = "N" Then
							If bDescProd Then
								If bDescLinha Then
									If dDescLinha > 0 Then
										If dDescDig > dDescLinha Then
											dPercDesc = dDescLinha
											bCalculado = True
										End If
									End If
								Else
									bCalculado = True
									dPercDesc = 0
								End If
							Else
								bCalculado = True
								dPercDesc = 0
							End If
						ElseIf drCliente("COD_LIMITADOR_DESCONTO").ToString.Trim = "S" OrElse drCliente("COD_LIMITADOR_DESCONTO").ToString.Trim = "L" Then
							' The client-limited percent is final when it is not above DESCONTO;
							' under "S", a typed percent above it falls through.
							If dPercDesc <= drCliente("DESCONTO") Then
								bCalculado = True
							End If
						End If
					End If
				ElseIf drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
					sIdAcucli = drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim
				End If
				If bCalculado = False Then

					' The line maximum takes precedence over the product maximum, and each caps
					' the typed percent. For example, typed 15, line maximum 0 and product maximum
					' 10 give 10. With both maximums at zero, the seller stage decides.
					If bDescProd Then
						If bDescLinha Then
							If dDescLinha > 0 Then
								If dDescDig > dDescLinha Then
									dPercDesc = dDescLinha
								Else
									dPercDesc = dDescDig
								End If
								bCalculado = True
							ElseIf dMaxProd > 0 Then
								If dDescDig > dMaxProd Then
									dPercDesc = dMaxProd
								Else
									dPercDesc = dDescDig
								End If
								bCalculado = True
							End If
						Else
							bCalculado = True
							dPercDesc = 0
						End If
					Else
						dPercDesc = 0
						bCalculado = True
					End If
				End If
				' A positive dDescLVen overrides dDescVen as the cap; with no seller limit the
				' result is 0.
				If bCalculado = False Then
					If dDescVen > 0 Then
						If dDescLVen > 0 Then
							If dDescDig > dDescLVen Then
								dPercDesc = dDescLVen
							Else
								dPercDesc = dDescDig
							End If
							bCalculado = True
						Else
							If dDescDig > dDescVen Then
								dPercDesc = dDescVen
							Else
								dPercDesc = dDescDig
							End If
							bCalculado = True
						End If
					Else
						dPercDesc = 0
						bCalculado = True
					End If
				End If
			End If
			Return dPercDesc
		Catch ex As Exception
			Throw New Exception("Erro PerDesc" & ex.Message)
		End Try
	End Function
#End Region
End Class
