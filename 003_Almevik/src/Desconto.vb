' Works out per-item discount amounts, net value and cashier discount from three percentages, a
' cashier percentage, a sale price, a quantity and a billed percentage. Rtdsc002 is the public
' entry point. It passes the truncated unit price to Rtdsc001, which computes the three component
' discounts for one unit according to the discount type and the FLG_SOBRE_DESCONTO setting.
' Rtdsc002 then scales those amounts by the quantity and builds the totals. Both functions read
' shared values declared elsewhere: drEmpresa for the FLG_ settings, iCasasVlr for decimal places,
' and objAUX for truncation and rounding. Results come back only through the ByRef strRetorno.
Imports Auxiliares.Publicas

Public Class Desconto

    ''' <summary>
    ''' Rtdsc001 fills the three component amounts for one unit. Rtdsc002 then replaces the total,
    ''' net, cashier and exchange fields with values for the whole quantity.
    ''' </summary>
    Public Structure strRetorno
        Dim dVlDesc1 As Decimal
        Dim dVlDesc2 As Decimal
        Dim dVlDesc3 As Decimal
        ''' <summary>
        ''' Cashier discount for the whole quantity. On the 9999 path it is cleared and the amount
        ''' goes into dVlTroca instead.
        ''' </summary>
        Dim dVlDesccx As Decimal
        Dim dVlDescTotal As Decimal
        Dim dVlLiq As Decimal
        ''' <summary>
        ''' Set only on the 9999 path, as the negative of the cashier amount.
        ''' </summary>
        Dim dVlTroca As Decimal
    End Structure

    ''' <summary>
    ''' Rtdsc001 compares the numeric value of sIdAcuCli only with SobreTodos, SobreItensMenores and
    ''' SobreZeros. Any other code, including 4 to 9, takes the branch that applies just the first
    ''' percentage.
    ''' </summary>
    Public Enum TipoDesconto
        SobreTodos = 1
        SobreItensMenores = 2
        SobreZeros = 3
        ' The sale screens (004) name the types otherwise. With no setting they fall back to
        ' 1, as FormCheckOut does; the larger discount without summing is SobreItensMenores.
        PorDepartamento = SobreTodos
        Preco_Base = SobreTodos
        DescontoMaiorNaoSomaValores = SobreItensMenores
        ' Codes TB_TIPO_DESCONTO does not hold (the registers write 1 to 3 only).
        QUANTIDADE = 4
        Valor = 5
        Misto = 6
        FixoBruto = 7
        Promocional = 8
        Promo_Pesquisa = 9
    End Enum

    ''' <summary>
    ''' Returns True whenever it does not throw. When the sale price is zero or less it only clears
    ''' the total, net, cashier and exchange fields. The quantity is used as an absolute value, so a
    ''' negative dQtPedido produces the same positive amounts.
    ''' </summary>
    Public Shared Function Rtdsc002(dPcDsc1 As Decimal, dPcDsc2 As Decimal, dPcDsc3 As Decimal, dPcDscCx As Decimal, dPcDscf As Decimal, dVlVda As Decimal, sIdAcuCli As String, dQtPedido As Decimal, dFaturado As Decimal, ByRef strRet As strRetorno) As Boolean
        Dim dVlPreco As Decimal, dVlVdaCx As Decimal, dVlPrecoIt As Decimal, dVlDE1I As Decimal, dVlDE2I As Decimal, dVlDE3I As Decimal, dVlDECxI As Decimal, dVlDEfxI As Decimal, dVlDscI As Decimal,
        dVlBcD1 As Decimal, dVlBcD2 As Decimal, dVlBcD3 As Decimal, dVlBcTl As Decimal, dVlBcLq As Decimal, dVlBcDf As Decimal, dVlBcCx As Decimal

        Try
            If dVlVda > 0 Then
                dVlPrecoIt = objAUX.Trunca(dVlVda, iCasasVlr)

                ' Gives the component discounts for a single unit. The total and net that Rtdsc001
                ' writes are replaced further down.
                Rtdsc001(dPcDsc1, dPcDsc2, dPcDsc3, dVlPrecoIt, sIdAcuCli, strRet)

                ' When dPcDscf is not 9999, the cashier amount is computed here and stays inside
                ' the net value. When it is 9999, the amount is handled after the net value has
                ' been built.
                If dPcDscf <> 9999 Then
                    dVlDECxI = ((dVlPrecoIt * dPcDscCx) / 100000)
                End If

                dVlBcTl = objAUX.Trunca(strRet.dVlDesc1, iCasasVlr) + objAUX.Trunca(strRet.dVlDesc3, iCasasVlr) + objAUX.Trunca((strRet.dVlDesc2 * Math.Abs(dQtPedido)), iCasasVlr) + objAUX.Trunca(dVlDECxI, 4)
                ' Each component is multiplied by the quantity and truncated before summing. Unit
                ' discounts 1.00, 0.50 and 0 with quantity 3 give 3.00 + 1.50 + 0 = 4.50.
                dVlBcLq = objAUX.Trunca((strRet.dVlDesc1) * Math.Abs(dQtPedido), iCasasVlr) + objAUX.Trunca((strRet.dVlDesc2) * Math.Abs(dQtPedido), iCasasVlr) + objAUX.Trunca((strRet.dVlDesc3) * Math.Abs(dQtPedido), iCasasVlr)
                ' Cashier amount for the whole quantity, kept to four decimals rather than
                ' iCasasVlr.
                dVlDECxI = objAUX.Trunca(dVlDECxI * Math.Abs(dQtPedido), 4)
                ' The gross value is rounded when FLG_ARREDONDAMENTO is S and truncated otherwise.
                ' Price 10.00 with quantity 3 gives 30.00 either way.
                dVlBcCx = IIf(drEmpresa.Item("FLG_ARREDONDAMENTO").ToString = "S", objAUX.Arred(dVlPrecoIt * Math.Abs(dQtPedido), iCasasVlr), objAUX.Trunca(dVlPrecoIt * Math.Abs(dQtPedido), iCasasVlr))
                dVlBcD3 = dVlBcLq

                strRet.dVlDescTotal = dVlBcD3 + dVlDECxI
                ' Continuing the example with no cashier discount: 30.00 - 4.50 = 25.50. On the
                ' 9999 path dVlDECxI is still zero at this point.
                strRet.dVlLiq = dVlBcCx - dVlBcD3 - dVlDECxI

                ' On 9999 the cashier amount is computed the same way, subtracted from the net and
                ' added to the total. Its negative is recorded in dVlTroca and dVlDesccx is left
                ' at zero.
                If dPcDscf = 9999 Then
                    dVlDECxI = ((dVlPrecoIt * dPcDscCx) / 100000)
                    dVlDECxI = objAUX.Trunca(dVlDECxI * Math.Abs(dQtPedido), 4)
                    dVlBcCx = dVlDECxI
                    dVlDECxI = Nothing
                    strRet.dVlDesccx = Nothing
                    strRet.dVlLiq = strRet.dVlLiq - dVlBcCx
                    strRet.dVlDescTotal = strRet.dVlDescTotal + dVlBcCx
                    strRet.dVlTroca = dVlBcCx * (-1)
                Else
                    strRet.dVlDesccx = dVlDECxI
                End If

                'Faturamento
                If dFaturado <> Nothing Then
                    ' Nothing on a Decimal is zero, so a zero dFaturado leaves the net unchanged.
                    ' Otherwise the net becomes that percentage of itself, truncated: 25.50 at 50
                    ' gives 12.75.
                    strRet.dVlLiq = objAUX.Trunca(((strRet.dVlLiq * dFaturado) / 100), iCasasVlr)
                End If
            Else
                ' The fields dVlDesc1 to dVlDesc3 are not touched on this path.
                strRet.dVlDescTotal = Nothing
                strRet.dVlLiq = Nothing
                strRet.dVlDesccx = Nothing
                strRet.dVlDescTotal = Nothing
                strRet.dVlTroca = Nothing
            End If
            Return True
        Catch ex As Exception
            ' Only the message of the caught exception is kept, with the function name added in
            ' front.
            Throw New Exception("Erro Rtdsc002" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Always works on one unit, because dQTPED is fixed at 1. Rtdsc002 uses only the three
    ''' component fields it writes.
    ''' </summary>
    Private Shared Function Rtdsc001(dDsc1 As Decimal, dDsc2 As Decimal, dDsc3 As Decimal, dPreco As Decimal, sIdAcuCli As String, ByRef strRet As strRetorno) As Boolean
        Dim dQTPED As Decimal
        Dim dValorSDesconto As Decimal = Nothing
        Dim dDSC2AUX As Decimal = Nothing
        Dim dVlPercent As Decimal = Nothing
        Dim dVlDesc1 As Decimal = Nothing
        Dim dVlDesc2 As Decimal = Nothing
        Dim dVlDesc3 As Decimal = Nothing
        Dim dVlDesconto As Decimal = Nothing, dVlIpi As Decimal = Nothing,
        dVlDesc31 As Decimal = Nothing, dVlDesc2AUX1 As Decimal = Nothing, dVlPercent1 As Decimal = Nothing, dVlliquido As Decimal = Nothing,
        dVlDescParcial As Decimal = Nothing, dVlDescTotal As Decimal = Nothing, dVlDesc1RET As Decimal = Nothing, dVlDesc2RET As Decimal = Nothing,
        dVlDesc3RET As Decimal = Nothing, dVlDesc31RET As Decimal = Nothing

        Try

            dQTPED = 1

            dDSC2AUX = Nothing
            ' A nonzero third percentage switches to fixed mode. The second percentage is set
            ' aside in dDSC2AUX and the first two are zeroed, so only the third and the set-aside
            ' value can apply.
            If dDsc3 <> Nothing Then
                dDSC2AUX = dDsc2
                dDsc1 = Nothing
                dDsc2 = Nothing
            End If

            dPreco = objAUX.Trunca(dPreco, iCasasVlr)
            dValorSDesconto = objAUX.Trunca(dPreco * dQTPED, iCasasVlr)

            ' If truncation leaves a very small price at zero, strRet is not changed.
            If dValorSDesconto > 0 Then
                'Começa verificando o tipo de desconto
                If drEmpresa.Item("FLG_SOBRE_DESCONTO").ToString = "N" Then
                    'Desconto simples
                    ' Descontos fixo
                    dVlDesc3RET = dValorSDesconto * (dDsc3 / 100)
                    ' In simple mode every percentage is taken from the same undiscounted base.
                    ' With base 100, first 10 and second 5, SobreTodos gives 10 and 5. A
                    ' non-numeric sIdAcuCli makes CDbl throw, and the Catch rethrows it.
                    dVlDesc1RET = Nothing
                    dVlDesc2RET = Nothing

                    'TIPO DESCONTO
                    If CDbl(sIdAcuCli) = TipoDesconto.SobreTodos Then
                        If dDsc3 <> Nothing Then
                            dVlDesc2RET = dValorSDesconto * (dDSC2AUX / 100)
                        Else
                            dVlDesc1RET = dValorSDesconto * (dDsc1 / 100)
                            dVlDesc2RET = dValorSDesconto * (dDsc2 / 100)
                        End If
                    ElseIf CDbl(sIdAcuCli) = TipoDesconto.SobreItensMenores Then
                        If dDsc3 <> Nothing Then
                            ' SobreItensMenores applies a single percentage. In fixed mode it is
                            ' the larger of the set-aside and third percentages, and it replaces
                            ' the third. Otherwise it is the larger of the first and second, with
                            ' a tie going to the first.
                            dVlDesc3RET = Nothing
                            dVlDesc2RET = dValorSDesconto * (IIf(dDSC2AUX > dDsc3, dDSC2AUX, dDsc3) / 100)
                        Else
                            If dDsc2 > dDsc1 Then
                                dVlDesc2RET = dValorSDesconto * (dDsc2 / 100)
                            Else
                                dVlDesc1RET = dValorSDesconto * (dDsc1 / 100)
                            End If
                        End If
                    ElseIf CDbl(sIdAcuCli) = TipoDesconto.SobreZeros AndAlso dDsc1 = Nothing Then
                        ' SobreZeros uses the second (or set-aside) percentage only when the first
                        ' is zero, which fixed mode always ensures. A nonzero first percentage
                        ' drops to the branch that applies the first alone.
                        dVlDesc2RET = dValorSDesconto * (IIf(dDsc3 <> Nothing, dDSC2AUX, dDsc2) / 100)
                    Else
                        dVlDesc1RET = dValorSDesconto * (dDsc1 / 100)
                    End If

                Else
                    'Sobre Desconto
                    'Percentuais
                    'Descontos fixo
                    dVlDesc1RET = Nothing
                    ' In cascading mode each percentage is taken from what remains after the
                    ' previous ones, starting with the third. Base 100 with first 10 and second 5
                    ' gives 10, then 5% of 90 = 4.50, leaving 85.50.
                    dVlDesc2RET = Nothing

                    dVlDesconto = dValorSDesconto


                    dVlDesc3RET = dVlDesconto * (dDsc3 / 100)

                    dVlDesconto = dVlDesconto - dVlDesc3RET

                    If CDbl(sIdAcuCli) = TipoDesconto.SobreTodos Then

                        If dDsc3 <> Nothing Then

                            dVlDesc2RET = dVlDesconto * (dDSC2AUX / 100)

                            dVlDesconto = dVlDesconto - dVlDesc2RET
                        Else

                            dVlDesc1RET = (dVlDesconto * dDsc1) / 100

                            dVlDesconto = dVlDesconto - dVlDesc1RET

                            dVlDesc2RET = (dVlDesconto * dDsc2) / 100

                            dVlDesconto = dVlDesconto - dVlDesc2RET

                        End If

                    ElseIf CDbl(sIdAcuCli) = TipoDesconto.SobreItensMenores OrElse CDbl(sIdAcuCli) = TipoDesconto.SobreZeros AndAlso dDsc1 = Nothing Then

                        ' SobreItensMenores still takes its percentage from the full base, as in
                        ' simple mode, and does not reduce the running remainder.
                        If CDbl(sIdAcuCli) = TipoDesconto.SobreItensMenores Then

                            If dDsc3 <> Nothing Then

                                dVlDesc3RET = Nothing

                                dVlDesc2RET = dValorSDesconto * (IIf(dDSC2AUX > dDsc3, dDSC2AUX, dDsc3) / 100)

                            Else

                                If dDsc2 > dDsc1 Then

                                    dVlDesc2RET = dValorSDesconto * (dDsc2 / 100)

                                Else

                                    dVlDesc1RET = dValorSDesconto * (dDsc1 / 100)
                                End If
                            End If
                        Else
                            ' SobreZeros here takes its percentage from the remainder left after
                            ' the third.
                            dVlDesc2RET = dVlDesconto * (IIf(dDsc3 <> Nothing, dDSC2AUX, dDsc2) / 100)

                            dVlDesconto = dVlDesconto - dVlDesc2RET
                        End If
                    Else

                        dVlDesc1RET = dVlDesconto * (dDsc1 / 100)

                        dVlDesconto = dVlDesconto - dVlDesc1RET

                    End If
                End If

                ' The total is built from two sums, each rounded once. It can therefore differ by
                ' a cent from adding the separately rounded fields.
                dVlDescParcial = dVlDesc1RET + dVlDesc31RET + dVlDesc3RET
                ' Rounding rule used for every amount: a zero becomes -0.004; any other value gets
                ' 0.004 added and is truncated to three decimals before Arred rounds it to two.
                ' For example, 3.3333 becomes 3.337 first.
                dVlDescParcial = objAUX.Arred(IIf(dVlDescParcial = 0, -0.004, objAUX.Trunca(dVlDescParcial + 0.004, 3)), 2)
                dVlDesc2RET = objAUX.Arred(IIf(dVlDesc2RET = 0, -0.004, objAUX.Trunca(dVlDesc2RET + 0.004, 3)), 2)

                dVlDescTotal = dVlDescParcial + dVlDesc2RET

                dVlIpi = (IIf(dValorSDesconto = 0, dValorSDesconto, dVlDescTotal / dValorSDesconto))
                dVlliquido = dValorSDesconto - (dVlDesc31RET + dVlDesc3RET)

                If (drEmpresa.Item("FLG_SOBRE_DESCONTO").ToString = "N") Then
                    ' In simple mode the net is the base minus the rounded total. In cascading
                    ' mode it stays as the unrounded remainder left by the deductions above.
                    dVlDesconto = dValorSDesconto - dVlDescTotal
                End If
                dVlDesc1RET = objAUX.Arred(IIf(dVlDesc1RET = 0, -0.004, objAUX.Trunca(dVlDesc1RET + 0.004, 3)), 2)
                dVlDesc31RET = objAUX.Arred(IIf(dVlDesc31RET = 0, -0.004, objAUX.Trunca(dVlDesc31RET + 0.004, 3)), 2)
                dVlDesc3RET = objAUX.Arred(IIf(dVlDesc3RET = 0, -0.004, objAUX.Trunca(dVlDesc3RET + 0.004, 3)), 2)


                strRet.dVlDesc1 = dVlDesc1RET
                strRet.dVlDesc2 = dVlDesc2RET
                strRet.dVlDesc3 = dVlDesc3RET
                strRet.dVlDescTotal = dVlDescTotal
                strRet.dVlLiq = dVlDesconto

            End If
            Return True
        Catch ex As Exception
            Throw New Exception("Rtdsc001" & vbNewLine & ex.Message)
        End Try
    End Function

End Class
