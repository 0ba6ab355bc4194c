' Computes the discount amounts and net value of a sale line. RtdscVDE takes a unit price, a
' quantity and discount percentages. It runs RtDsc001 on a single unit, with a nonzero customer
' mode temporarily replacing ttPAR.iIdAcu, and then scales the per-unit amounts by the quantity.
' RtDsc001 fills a TRtDsc001 in one of two ways: every percentage taken from the gross value, or
' each one taken in turn from the remaining net value.
Imports Auxiliares.Publicas
Imports System.Math

Public Class DSC001
    Dim ttRET As TRtDsc001
    Dim ttCTB As TDscParam
    ''' <summary>
    ''' Settings read by both subs: sIdDsd "N" selects independent discounts over cascading ones,
    ''' sIdArred "S" selects Arred over Trunca for the line total, iIdCsDcVl is the place count
    ''' given to Trunca, and iIdAcu selects how the discounts combine.
    ''' </summary>
    Structure TDscParam
        Dim sIdDsd As String
        Dim sIdArred As String
        Dim iIdCsDcVl As Integer
        Dim iIdAcu As Integer
    End Structure

    ''' <summary>
    ''' Results of one calculation; _dsccx is written only by RtdscVDE.
    ''' </summary>
    Structure TRtDsc001
        Dim desctot As Decimal
        Dim valdesc As Decimal
        Dim valliqu As Decimal
        Dim desc_u As Decimal
        Dim valo_u As Decimal
        Dim _dsc1v As Decimal
        Dim _dsctv As Decimal
        Dim _dsc2v As Decimal
        Dim _dsc3v As Decimal
        Dim _dsccx As Decimal
    End Structure


    ''' <summary>
    ''' Percentages are on a 0–100 scale. When _dsc3 is nonzero, _dsc1 and _dsct are zeroed through
    ''' ByRef, and _preco comes back passed through Trunca, so callers should pass copies they can
    ''' lose. Any exception is swallowed, leaving ttRET partly filled.
    ''' </summary>
    Private Shared Sub RtDsc001(ByRef _dsc1 As Decimal, ByRef _dsc2 As Decimal, ByRef _dsc3 As Decimal, ByRef _preco As Decimal, _qtven As Decimal, ByRef _dsct As Decimal, ByRef ttPAR As TDscParam, ByRef ttRET As TRtDsc001)

        Try
            Dim adsctv As Decimal = 0

            ' _dsc1v, _dsc2v, _dsc3v and _dsctv are assigned on every path below, so only these
            ' fields need clearing; _dsccx keeps its earlier value.
            ttRET.desctot = 0
            ttRET.valdesc = 0
            ttRET.valliqu = 0
            ttRET.desc_u = 0
            ttRET.valo_u = 0

            ' A nonzero _dsc3 displaces _dsc1, and _dsct is kept in adsctv so the branches below
            ' can still use it.
            If _dsc3 <> 0 Then
                adsctv = _dsct
                _dsc1 = 0
                _dsct = 0
            End If

            _preco = objAUX.Trunca(_preco, ttPAR.iIdCsDcVl)
            Dim vlbrut As Decimal = objAUX.Trunca(_preco * _qtven, ttPAR.iIdCsDcVl)

            ' Here each percentage is taken from vlbrut, and valliqu is only set after the totals.
            If ttPAR.sIdDsd = "N" Then '--------------------------------> Desconto não Destacado do Preço

                ttRET._dsc2v = vlbrut * (_dsc2 / 100)
                ttRET._dsc3v = vlbrut * (_dsc3 / 100)
                ttRET._dsc1v = 0
                ttRET._dsctv = 0


                If ttPAR.iIdAcu = 1 Then  '---------------------------------------------> Acumulativos

                    If _dsc3 <> 0 Then
                        ttRET.desc_u = ttRET._dsc3v
                        ttRET._dsctv = vlbrut * (adsctv / 100)
                    Else
                        ttRET._dsc1v = vlbrut * (_dsc1 / 100)
                        ttRET.desc_u = ttRET._dsc1v
                        ttRET._dsctv = vlbrut * (_dsct / 100)

                    End If

                ElseIf ttPAR.iIdAcu = 2 Or (ttPAR.iIdAcu = 3 And _dsc1 = 0) Then  '-----> Exclusivo; _dsc1 = 0 Only Acumulativo

                    ' Mode 2 applies only the larger of two percentages: with _dsct 5 and _dsc1 8,
                    ' _dsctv is 8% of vlbrut and _dsc1v stays 0.
                    If ttPAR.iIdAcu = 2 Then
                        If _dsc3 <> 0 Then
                            ttRET._dsc3v = 0
                            ttRET._dsctv = vlbrut * (IIf(adsctv > _dsc3, adsctv, _dsc3) / 100)
                        Else
                            ttRET._dsctv = vlbrut * (IIf(_dsct > _dsc1, _dsct, _dsc1) / 100)
                        End If
                    Else
                        ttRET._dsctv = vlbrut * (_dsct / 100)
                    End If

                Else  '-----------------------------------------------------------------> Exclusivo sequencial

                    ' Any other mode, including 3 with a nonzero _dsc1, applies only _dsc1, so
                    ' _dsctv stays 0.
                    ttRET._dsc1v = vlbrut * (_dsc1 / 100)
                    ttRET.desc_u = ttRET._dsc1v

                End If

            Else  '----------------------------------------------------------------------> Desconto Destacado do Preço

                ' Cascading: each discount comes off what is left after the previous ones.
                ttRET.valliqu = vlbrut
                ttRET._dsc2v = ttRET.valliqu * (_dsc2 / 100)
                ttRET.valliqu = ttRET.valliqu - ttRET._dsc2v

                ttRET._dsc3v = ttRET.valliqu * (_dsc3 / 100)
                ttRET.valliqu = ttRET.valliqu - ttRET._dsc3v

                ttRET._dsc1v = 0
                ttRET._dsctv = 0

                ' With vlbrut 100, _dsc1 10 and _dsct 5, _dsc1v is 10, which leaves 90, and _dsctv
                ' is 4.5, which leaves 85.5.
                If ttPAR.iIdAcu = 1 Then  '---------------------------------------------> Acumulativos

                    If _dsc3 <> 0 Then
                        ttRET.desc_u = ttRET._dsc3v
                        ttRET._dsctv = ttRET.valliqu * (adsctv / 100)
                        ttRET.valliqu = ttRET.valliqu - ttRET._dsctv
                    Else
                        ttRET._dsc1v = ttRET.valliqu * _dsc1 / 100
                        ttRET.valliqu = ttRET.valliqu - ttRET._dsc1v
                        ttRET.desc_u = ttRET._dsc1v
                        ttRET._dsctv = ttRET.valliqu * _dsct / 100
                        ttRET.valliqu = ttRET.valliqu - ttRET._dsctv
                    End If

                ElseIf ttPAR.iIdAcu = 2 Or (ttPAR.iIdAcu = 3 And _dsc1 = 0) Then  '-----> Exclusivo; _dsc1 = 0 Only Acumulativo

                    ' Unlike the rest of this branch, mode 2 takes its percentage from vlbrut and
                    ' does not reduce valliqu.
                    If ttPAR.iIdAcu = 2 Then
                        If _dsc3 <> 0 Then
                            ttRET._dsc3v = 0
                            ttRET._dsctv = vlbrut * (IIf(adsctv > _dsc3, adsctv, _dsc3) / 100)
                        Else
                            ttRET._dsctv = vlbrut * (IIf(_dsct > _dsc1, _dsct, _dsc1) / 100)
                        End If
                    Else
                        ttRET._dsctv = ttRET.valliqu * (_dsct / 100)
                        ttRET.valliqu = ttRET.valliqu - ttRET._dsctv
                    End If

                Else  '-----------------------------------------------------------------> Exclusivo sequencial

                    ' As in the undestacked case, only _dsc1 applies here, but it comes off the
                    ' net left after _dsc2 and _dsc3.
                    ttRET._dsc1v = ttRET.valliqu * (_dsc1 / 100)
                    ttRET.valliqu = ttRET.valliqu - ttRET._dsc1v
                    ttRET.desc_u = ttRET._dsc1v

                End If

            End If

            '-------------------------------------------------------------> Totaliza
            Dim vlndsc As Decimal = ttRET._dsc1v + ttRET._dsc2v + ttRET._dsc3v

            ' Nonzero values get 0.004 added before Arred (1.2345 becomes 1.2385), while a zero
            ' value becomes -0.004 + 0.004 and so stays zero.
            vlndsc = objAUX.Arred(IIf(vlndsc = 0, -0.004, vlndsc) + 0.004, 2)
            ttRET._dsctv = objAUX.Arred(IIf(ttRET._dsctv = 0, -0.004, ttRET._dsctv) + 0.004, 2)
            ttRET.valdesc = vlndsc + ttRET._dsctv
            ' With zero gross, desctot is 0 instead of dividing by zero.
            ttRET.desctot = IIf(vlbrut = 0, vlbrut, ttRET.valdesc / vlbrut)


            ' valo_u uses _dsc2v and _dsc3v before their own Arred step below.
            ttRET.valo_u = vlbrut - (ttRET._dsc2v + ttRET._dsc3v)

            ' Only the undestacked case derives valliqu from the rounded totals; the cascading
            ' case keeps its running net.
            If ttPAR.sIdDsd = "N" Then
                ttRET.valliqu = vlbrut - ttRET.valdesc
            End If

            '-------------------------------------------------------------> Arredondamento
            ttRET._dsc1v = objAUX.Arred(IIf(ttRET._dsc1v = 0, -0.004, ttRET._dsc1v) + 0.004, 2)
            ttRET._dsc2v = objAUX.Arred(IIf(ttRET._dsc2v = 0, -0.004, ttRET._dsc2v) + 0.004, 2)
            ttRET._dsc3v = objAUX.Arred(IIf(ttRET._dsc3v = 0, -0.004, ttRET._dsc3v) + 0.004, 2)

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' dVlVda is the unit price and dQtAten the quantity. ttPAR is restored after the inner call,
    ''' but ttRET's desctot, valdesc, desc_u and valo_u remain one-unit figures, while the discount
    ''' amounts and valliqu cover the whole quantity.
    ''' </summary>
    Public Shared Sub RtdscVDE(ByRef dVlVda As Decimal, _
                               ByRef dQtAten As Decimal, _
                               ByRef iIdAcucli As Integer, _
                               ByRef dVlDsc1 As Decimal, _
                               ByRef dVlDsc2 As Decimal, _
                               ByRef dVlDsc3 As Decimal, _
                               ByRef dVlDscf As Decimal, _
                               ByRef dVlDscCx As Decimal, _
                               ByRef ttPAR As TDscParam, _
                               ByRef ttRET As TRtDsc001)

        Dim _acu As Integer, iIdAcu As Integer
        Dim _preco As Decimal, dcto As Decimal, preco As Decimal

        _preco = dVlVda
        iIdAcu = iIdAcucli
        dcto = dVlDsc1
        ' A nonzero dVlDsc2 takes the place of dVlDscf as the percentage passed on as _dsct.
        Dim _dscf As Decimal = IIf(dVlDsc2 = 0, dVlDscf, dVlDsc2)
        preco = _preco


        ' _preco becomes the line total: the truncated unit price times the quantity, then brought
        ' to 2 places by Arred or Trunca.
        If ttPAR.sIdArred = "S" Then
            _preco = objAUX.Arred(objAUX.Trunca(_preco, ttPAR.iIdCsDcVl) * dQtAten, 2)
        Else
            _preco = objAUX.Trunca(objAUX.Trunca(_preco, ttPAR.iIdCsDcVl) * dQtAten, 2)
        End If

            ' ttPAR is ByRef, so the mode override must be undone after the call or the caller's
            ' settings would keep it.
            _acu = ttPAR.iIdAcu

            ttPAR.iIdAcu = IIf(iIdAcu = 0, ttPAR.iIdAcu, iIdAcu)
            Dim dsc2 As Decimal = 0
            ' Local copies absorb RtDsc001's ByRef changes; dsc2 is 0, so _dsc2v comes back 0, and
            ' quantity 1 gives per-unit amounts.
            RtDsc001(dcto, dsc2, dVlDsc3, preco, 1, _dscf, ttPAR, ttRET)
            ttPAR.iIdAcu = _acu

            ttRET._dsc1v = objAUX.Trunca(ttRET._dsc1v * dQtAten, ttPAR.iIdCsDcVl)
            ttRET._dsc2v = objAUX.Trunca(ttRET._dsc2v * dQtAten, ttPAR.iIdCsDcVl)
            ttRET._dsc3v = objAUX.Trunca(ttRET._dsc3v * dQtAten, ttPAR.iIdCsDcVl)
            ttRET._dsctv = objAUX.Trunca(ttRET._dsctv * dQtAten, ttPAR.iIdCsDcVl)
            ' With dVlDscCx 500 and _preco 200, _dsccx is 500 × 200 / 100000 = 1.
            ttRET._dsccx = dVlDscCx * _preco / 100000

            ' This replaces the valliqu from RtDsc001 with the line total minus every scaled
            ' discount.
            ttRET.valliqu = _preco - (ttRET._dsc1v + ttRET._dsc2v + ttRET._dsc3v + ttRET._dsctv + ttRET._dsccx)

    End Sub


End Class
