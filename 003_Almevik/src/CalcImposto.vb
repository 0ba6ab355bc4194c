' Computes purchase cost figures for goods entering a store: a tax base from the unit price plus
' IPI and MVA, an ICMS amount on that base, a net value with apportioned freight and other
' charges, and the new average unit cost (PMU) after an entry. All members are Shared and keep no
' state between calls. Each PMU overload gathers per-store settings through
' ProPublicas.Configuracao, or takes them as arguments, and builds a per-unit entry value. It then
' applies a bonus-CFOP percentage and either blends the entry with the existing stock value or
' spreads it over the entered units. Every function catches its own exceptions and returns 0, and
' the PMU overloads also show the error in a message box.
Imports System.Windows.Forms
Imports Auxiliares

''' <summary>
''' Only Shared functions, so callers use the class name directly and nothing is carried between
''' calls.
''' </summary>
Public Class CalcImposto
    ' lVlrLiquido: base + frete + outros
    ' lVlrAliquota: icms com base
    ' icmstipo: D - ICM nao esta incluido (Default)
    '           S - ICM esta incluido
    '           N - n calcula
    Public Shared Function BaseCalculo(dVlrUnitario As Decimal _
                                      , dPerIpi As Decimal _
                                      , dPerMva As Decimal) As Decimal

        Dim dBase As Decimal = 0
        Dim dValIpi As Decimal = 0
        Dim dValMva As Decimal = 0

        Try
            dBase = 0
            ' IPI is a percentage of the unit value; a zero or negative percentage adds nothing.
            If dPerIpi > 0 Then
                dValIpi = (dVlrUnitario * dPerIpi) / 100
            End If
            If dPerMva > 0 Then
                ' MVA applies to the unit value already raised by IPI, so the two compound.
                ' Example: unit 100 with IPI 10% gives 10, then MVA 40% on 110 gives 44, so the
                ' base is 154.
                dValMva = dVlrUnitario + dValIpi
                dValMva = (dValMva * dPerMva) / 100
            End If
            dBase += dVlrUnitario + dValIpi + dValMva
        Catch ex As Exception
            ' A Decimal overflow in the arithmetic lands here, and the caller gets 0 instead of an
            ' exception.
            dBase = 0
        End Try
        Return dBase
    End Function

    ''' <summary>
    ''' The caller supplies the existing stock state: cost dPmuEst per dEmbalagem units and dEstoque
    ''' units on hand. The entry's unit count is dQtdEnt * dQtdEmb, which is added to dEstoque in
    ''' the averaging branch.
    ''' </summary>
    Public Shared Function PMU(ByVal wTela As IWin32Window _
                               , ByVal dValorEnt As Decimal _
                               , ByVal dQtdEnt As Decimal _
                               , ByVal dQtdEmb As Decimal _
                               , ByVal sCfop As String _
                               , ByVal dPerDesc As Decimal _
                               , ByVal dSubs As Decimal _
                               , ByVal dIpi As Decimal _
                               , ByVal sCodPro As String _
                               , ByVal sCodLoja As String _
                               , ByVal dEstoque As Decimal _
                               , ByVal dEmbalagem As Decimal _
                               , ByVal dPmuEst As Decimal _
                               , ByVal dVlrFCP As Decimal _
                               , ByVal tpConexao As Auxiliar.TipoConexao) As Decimal

        Dim dPmu As Decimal = 0
        Dim dTotalEntrada As Decimal = 0
        Dim dTotalEstoque As Decimal = 0
        Dim dValorUnitario As Decimal = 0
        Dim dValorPmuEst As Decimal = 0
        Dim dPerBonif As Decimal = 0
        Dim dVlrDesc As Decimal = 0
        Dim sCustoPon As String = String.Empty
        Dim sCfopBon As String = String.Empty
        Dim dtPrdCom As New DataTable
        Dim gCmd As New Conexao.GenericCommand
        Dim gSql As New Conexao.ADOSeven.GenericSql
        Dim auxData As New Auxiliares.Data
        Dim sCustoUsaDesc As String = String.Empty
        Dim sCustoUsaSubs As String = String.Empty
        Dim sCustoUsaIpi As String = String.Empty
        Dim sCustoUsaFCP As String = String.Empty

        Try
            gCmd.Connection = Conexao.GenericCommand.GenericConnection

            PMU = 0

            ' Custo Ponderado and CFOP Bonificado get no default. When they are unset, the
            ' weighted branch is skipped, and a non-blank sCfop never matches the empty bonus
            ' CFOP.
            ProPublicas.Configuracao(wTela, "CUSTO", "Custo Ponderado", sCustoPon,
                                     ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
            ProPublicas.Configuracao(wTela, "CUSTO", "CFOP Bonificado", sCfopBon,
                                     ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
            ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com Substituicao", sCustoUsaSubs,
                                     ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
            ' The four Recepcao flags default to "S" when unset, so each charge is included unless
            ' another value is stored. The checks below compare case-insensitively through
            ' ToUpper.
            If sCustoUsaSubs = String.Empty Then sCustoUsaSubs = "S"

            ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com IPI", sCustoUsaIpi,
                                     ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
            If sCustoUsaIpi = String.Empty Then sCustoUsaIpi = "S"

            ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com FCP", sCustoUsaFCP,
                                     ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
            If sCustoUsaFCP = String.Empty Then sCustoUsaFCP = "S"

            ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com Desconto", sCustoUsaDesc,
                                     ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
            If sCustoUsaDesc = String.Empty Then sCustoUsaDesc = "S"

            ' The current stock value is the per-unit cost (dPmuEst over dEmbalagem) times the
            ' stock units. A dEmbalagem of 0 raises DivideByZeroException, which the catch turns
            ' into a 0 result.
            dValorPmuEst = ((dPmuEst / dEmbalagem) * dEstoque)
            ' The bonus setting holds a CFOP and a percentage separated by ';'. The percentage is
            ' read first because the next line overwrites sCfopBon with the CFOP part. Val gives 0
            ' for a non-numeric field, and Int drops any fraction.
            dPerBonif = Int(Val(objSTR.RetString(sCfopBon, ";", 2)))
            sCfopBon = objSTR.RetString(sCfopBon, ";", 1)

            'PRIMEIRO PEGO SOMENTE O VALOR UNITARIO, QDO ESTE VALOR E ENCONTRADO, REALIZO ALGUNS DESCONTOS OU ACRESCIMOS
            'VEJO SE O MESMO NAO ESTA ZERADO, ENTAO ENCONTRO O VALOR TOTAL DA ENTRADA
            If sCustoUsaDesc.ToUpper = "S" Then
                ' The discount is a percentage of the unit entry value, not of the entry total.
                If dPerDesc > 0 Then
                    dVlrDesc = ((dValorEnt * dPerDesc) / 100)
                End If
            End If
            ' Substitution, IPI and FCP arrive as totals for the whole entry and are turned into
            ' per-unit amounts. If dQtdEnt is 0 and an amount is positive, the division throws and
            ' the result is 0.
            If sCustoUsaSubs.ToUpper = "S" Then
                If dSubs > 0 Then
                    dSubs = (dSubs / dQtdEnt)
                End If
            End If
            If sCustoUsaIpi.ToUpper = "S" Then
                If dIpi > 0 Then
                    dIpi = (dIpi / dQtdEnt)
                End If
            End If

            If sCustoUsaFCP.ToUpper = "S" Then
                If dVlrFCP > 0 Then
                    dVlrFCP = (dVlrFCP / dQtdEnt)
                End If
            End If
            ' Example: value 10, substitution 20 over 4 gives 5, IPI 4 over 4 gives 1, and a 10%
            ' discount gives 1, so the unit value is 15.
            dValorUnitario = ((((dValorEnt + dSubs) + dIpi) + dVlrFCP) - dVlrDesc)

            If Trim(sCfop) <> String.Empty Then
                ' Only an exact match after trimming triggers the bonus cut. For example, 15 with
                ' a 20% bonus becomes 12.
                If Trim(sCfop) = Trim(sCfopBon) Then
                    dValorUnitario = dValorUnitario - ((dValorUnitario * dPerBonif) / 100)
                End If
            End If

            dTotalEntrada = (dValorUnitario * dQtdEnt)

            ' Weighted mode scales each part by its share of the combined value. Example: stock
            ' value 100 over 10 units and entry total 100 with dQtdEnt 1 and dQtdEmb 10 give dPmu
            ' = (0.5*100)/10 = 5 and a stock part (0.5*100)/10 = 5, so PMU is 10. If stock value
            ' plus entry total is 0, the division throws and 0 is returned.
            If sCustoPon.ToUpper = "S" Then
                dPmu = (((dTotalEntrada / (dValorPmuEst + dTotalEntrada)) * dTotalEntrada) / (dQtdEnt * dQtdEmb))
                If dValorPmuEst > 0 Then
                    ' Runs only when there is a stock value; a positive stock value also means
                    ' dEstoque is not 0 here.
                    dValorPmuEst = (((dValorPmuEst / (dValorPmuEst + dTotalEntrada)) * dValorPmuEst) / dEstoque)
                End If
                PMU = (dPmu + dValorPmuEst)
            Else
                If dValorPmuEst > 0 Then
                    ' Simple average: stock value plus entry total, divided by stock units plus
                    ' entered units. Example: 100 over 10 units plus an entry of 120 for 2 x 5
                    ' units gives 220 / 20 = 11.
                    PMU = ((dValorPmuEst + dTotalEntrada) / (dEstoque + (dQtdEnt * dQtdEmb)))
                Else
                    ' With no stock value, the cost is the entry total spread over its units. A
                    ' zero or negative total leaves the result at 0.
                    If dTotalEntrada > 0 AndAlso dQtdEnt > 0 Then
                        PMU = (dTotalEntrada / (dQtdEnt * dQtdEmb))
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user, and the caller only sees 0.
            PMU = 0
            MessageBox.Show(ex.Message, "Erro PMU", MessageBoxButtons.OK,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        'valor de compra
        'qta compra
        'qta estoque
        'multiplicador
        'unid apres?
        'sta ativo?
        'cfop
        'perc desconto
        'perc base icm substituicao
        'per
        'sPrdCustoPon
    End Function

    ''' <summary>
    ''' This variant loads the product row itself and treats dDesc as the discount percentage. It
    ''' reads only the two CUSTO settings, so discount, substitution and IPI are always included,
    ''' and no FCP, freight or other charges enter the cost.
    ''' </summary>
    Public Shared Function PMU(ByVal wTela As IWin32Window _
                               , ByVal dValorEnt As Decimal _
                               , ByVal dQtdEnt As Decimal _
                               , ByVal dQtdEmb As Decimal _
                               , ByVal sCfop As String _
                               , ByVal dDesc As Decimal _
                               , ByVal dSubs As Decimal _
                               , ByVal dIpi As Decimal _
                               , ByVal dPerRepasse As Decimal _
                               , ByVal sCodPro As String _
                               , ByVal sCodFab As String _
                               , ByVal sCodLoja As String _
                               , ByVal tpConexao As Auxiliar.TipoConexao) As Decimal

        Dim dPmu As Decimal = 0
        Dim dTotalEntrada As Decimal = 0
        Dim dTotalEstoque As Decimal = 0
        Dim dValorUnitario As Decimal = 0
        Dim dValorPmuEst As Decimal = 0
        Dim dPerBonif As Decimal = 0
        Dim dVlrDesc As Decimal = 0
        Dim sCustoPon As String = String.Empty
        Dim sCfopBon As String = String.Empty
        Dim dtProd As DataRow = Nothing
        Dim dtPrdCom As New DataTable
        Dim gCmd As New Conexao.GenericCommand
        Dim gSql As New Conexao.ADOSeven.GenericSql
        Dim auxData As New Auxiliares.Data

        Try
            gCmd.Connection = Conexao.GenericCommand.GenericConnection

            PMU = 0

            ' The returned row supplies VALOR_PMU, QTA_EMBALAGEM and QTA_ESTOQUE for the current
            ' stock state. When no row comes back, the result is 0.
            dtProd = ProPublicas.VerificaProduto(sCodPro, String.Empty, sCodFab, False, "A", sCodLoja, False)

            If dtProd IsNot Nothing Then
                ProPublicas.Configuracao(wTela, "CUSTO", "Custo Ponderado", sCustoPon,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                ProPublicas.Configuracao(wTela, "CUSTO", "CFOP Bonificado", sCfopBon,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                ' Row values are Object and are combined through late binding. A missing or
                ' non-numeric column value throws, and the catch returns 0.
                dValorPmuEst = ((dtProd("VALOR_PMU") / dtProd("QTA_EMBALAGEM")) * dtProd("QTA_ESTOQUE"))
                dPerBonif = Int(Val(objSTR.RetString(sCfopBon, ";", 2)))
                sCfopBon = objSTR.RetString(sCfopBon, ";", 1)

                'PRIMEIRO PEGO SOMENTE O VALOR UNITARIO, QDO ESTE VALOR E ENCONTRADO, REALIZO ALGUNS DESCONTOS OU ACRESCIMOS
                'VEJO SE O MESMO NAO ESTA ZERADO, ENTAO ENCONTRO O VALOR TOTAL DA ENTRADA
                If dDesc > 0 Then
                    dVlrDesc = ((dValorEnt * dDesc) / 100)
                End If
                If dSubs > 0 Then
                    dSubs = (dSubs / dQtdEnt)
                End If
                If dIpi > 0 Then
                    dIpi = (dIpi / dQtdEnt)
                End If
                dValorUnitario = (((dValorEnt + dSubs) + dIpi) - dVlrDesc)
                If Trim(sCfop) <> String.Empty Then
                    If Trim(sCfop) = Trim(sCfopBon) Then
                        dValorUnitario = (dValorUnitario - ((dValorUnitario * dPerBonif) / 100))
                    End If
                End If
                ' Unlike the other overloads, the entry total here is divided by dQtdEmb, and
                ' later divisions use dQtdEnt alone. Example: unit 12 with 3 entered and 6 per
                ' pack gives 12*3/6 = 6.
                dTotalEntrada = ((dValorUnitario * dQtdEnt) / dQtdEmb)
                'CUSTO PONDERADO

                If sCustoPon.ToUpper = "S" Then
                    ' The entry's share of the combined value times the entry total, divided by
                    ' dQtdEnt. With no stock value, this reduces to dTotalEntrada / dQtdEnt. The
                    ' result then adds the stored VALOR_PMU to it.
                    dPmu = (((dTotalEntrada / (dValorPmuEst + dTotalEntrada)) * dTotalEntrada) / dQtdEnt)
                    If dValorPmuEst > 0 Then
                        dValorPmuEst = (((dValorPmuEst / (dValorPmuEst + dTotalEntrada)) * dValorPmuEst) / dtProd("qta_estoque"))
                    End If
                    PMU = (dPmu + dtProd("VALOR_PMU"))
                Else
                    If dValorPmuEst > 0 Then
                        ' Simple average over QTA_ESTOQUE plus dQtdEnt, with no dQtdEmb factor in
                        ' the divisor.
                        PMU = ((dValorPmuEst + dTotalEntrada) / (dtProd("QTA_ESTOQUE") + dQtdEnt))
                    Else
                        If dTotalEntrada > 0 AndAlso dQtdEnt > 0 Then
                            PMU = (dTotalEntrada / dQtdEnt)
                        End If
                    End If
                End If

            Else
                PMU = 0
            End If

        Catch ex As Exception
            PMU = 0
            MessageBox.Show(ex.Message, "Erro PMU", MessageBoxButtons.OK,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function
    'devolucao
    'entrada com frete

    Public Shared Function PMU(ByVal wTela As IWin32Window _
                               , ByVal dValorEnt As Decimal _
                               , ByVal dQtdEnt As Decimal _
                               , ByVal dQtdEmb As Decimal _
                               , ByVal sCfop As String _
                               , ByVal dPerDesc As Decimal _
                               , ByVal dSubs As Decimal _
                               , ByVal dIpi As Decimal _
                               , ByVal dPerRepasse As Decimal _
                               , ByVal sCodPro As String _
                               , ByVal sCodFab As String _
                               , ByVal sCodLoja As String _
                               , ByVal sCustoPon As String _
                               , ByVal sCfopBon As String _
                               , ByVal dFrete As Decimal _
                               , ByVal dOutros As Decimal _
                               , ByVal dMva As Decimal _
                               , ByVal dVlrFCP As Decimal _
                               , Optional ByVal tpConexao As Auxiliar.TipoConexao = Auxiliar.TipoConexao.Local) As Decimal

        Dim dPmu As Decimal = 0
        Dim dTotalEntrada As Decimal = 0
        Dim dTotalEstoque As Decimal = 0
        Dim dValorUnitario As Decimal = 0
        Dim dValorPmuEst As Decimal = 0
        Dim dPerBonif As Decimal = 0
        Dim dVlrDesc As Decimal = 0
        Dim dtProd As DataRow = Nothing
        Dim dtPrdCom As New DataTable
        Dim gCmd As New Conexao.GenericCommand
        Dim gSql As New Conexao.ADOSeven.GenericSql
        Dim auxData As New Auxiliares.Data
        Dim sCustoUsaFrete As String = String.Empty
        Dim sCustoUsaOutros As String = String.Empty
        Dim sCustoUsaDesc As String = String.Empty
        Dim sCustoUsaSubs As String = String.Empty
        Dim sCustoUsaIpi As String = String.Empty
        Dim sCustoUsaFCP As String = String.Empty

        Try
            gCmd.Connection = Conexao.GenericCommand.GenericConnection

            PMU = 0

            ' This overload takes the Custo Ponderado and CFOP Bonificado values as arguments
            ' instead of reading them. It loads the product row for the stock state and adds
            ' freight and other charges as further per-unit components.
            dtProd = ProPublicas.VerificaProduto(sCodPro, String.Empty, sCodFab, False, "A", sCodLoja, False)

            If dtProd IsNot Nothing Then

                ' Six Recepcao flags, each defaulting to "S" when unset, decide which components
                ' enter the unit value.
                ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com Substituicao", sCustoUsaSubs,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                If sCustoUsaSubs = String.Empty Then sCustoUsaSubs = "S"

                ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com IPI", sCustoUsaIpi,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                If sCustoUsaIpi = String.Empty Then sCustoUsaIpi = "S"

                ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com Desconto", sCustoUsaDesc,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                If sCustoUsaDesc = String.Empty Then sCustoUsaDesc = "S"

                ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com Frete", sCustoUsaFrete,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                If sCustoUsaFrete = String.Empty Then sCustoUsaFrete = "S"

                ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com Outros", sCustoUsaOutros,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                If sCustoUsaOutros = String.Empty Then sCustoUsaOutros = "S"

                ProPublicas.Configuracao(wTela, "Recepcao", "Atualiza Custo Com FCP", sCustoUsaFCP,
                                         ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, sCodLoja, tpConexao, "R")
                If sCustoUsaFCP = String.Empty Then sCustoUsaFCP = "S"

                ' The stock value comes from the product row. A QTA_EMBALAGEM of 0 makes this
                ' throw, so the function returns 0.
                dValorPmuEst = ((dtProd("VALOR_PMU") / dtProd("QTA_EMBALAGEM")) * dtProd("QTA_ESTOQUE"))
                ' sCfopBon arrives as a parameter but is split the same way. The percentage must
                ' be read before the next line overwrites the string with its CFOP part.
                dPerBonif = Int(Val(objSTR.RetString(sCfopBon, ";", 2)))
                sCfopBon = objSTR.RetString(sCfopBon, ";", 1)

                'PRIMEIRO PEGO SOMENTE O VALOR UNITARIO, QDO ESTE VALOR E ENCONTRADO, REALIZO ALGUNS DESCONTOS OU ACRESCIMOS
                'VEJO SE O MESMO NAO ESTA ZERADO, ENTAO ENCONTRO O VALOR TOTAL DA ENTRADA
                If sCustoUsaDesc.ToUpper = "S" Then
                    If dPerDesc > 0 Then
                        dVlrDesc = ((dValorEnt * dPerDesc) / 100)
                    End If
                End If
                If sCustoUsaSubs.ToUpper = "S" Then
                    If dSubs > 0 Then
                        dSubs = (dSubs / dQtdEnt)
                    End If
                End If
                If sCustoUsaIpi.ToUpper = "S" Then
                    If dIpi > 0 Then
                        dIpi = (dIpi / dQtdEnt)
                    End If
                End If
                ' Freight and other charges, like substitution and IPI, are entry totals divided
                ' by dQtdEnt into per-unit amounts.
                If sCustoUsaFrete.ToUpper = "S" Then
                    If dFrete > 0 Then
                        dFrete = (dFrete / dQtdEnt)
                    End If
                End If
                If sCustoUsaOutros.ToUpper = "S" Then
                    If dOutros > 0 Then
                        dOutros = (dOutros / dQtdEnt)
                    End If
                End If
                If sCustoUsaFCP.ToUpper = "S" Then
                    If dVlrFCP > 0 Then
                        dVlrFCP = (dVlrFCP / dQtdEnt)
                    End If
                End If

                ' Example: value 10, freight 6 over 3 adds 2, and others 3 over 3 adds 1; with no
                ' other components, the unit value is 13 before any bonus cut.
                dValorUnitario = ((((((dValorEnt + dSubs) + dIpi) + dFrete) + dOutros) + dVlrFCP) - dVlrDesc)
                If Trim(sCfop) <> String.Empty Then
                    If Trim(sCfop) = Trim(sCfopBon) Then
                        dValorUnitario = (dValorUnitario - ((dValorUnitario * dPerBonif) / 100))
                    End If
                End If
                dTotalEntrada = (dValorUnitario * dQtdEnt)

                ' Same weighted and simple averaging as the first overload. Stock units come from
                ' QTA_ESTOQUE, and entered units are dQtdEnt * dQtdEmb.
                If sCustoPon.ToUpper = "S" Then
                    dPmu = (((dTotalEntrada / (dValorPmuEst + dTotalEntrada)) * dTotalEntrada) / (dQtdEnt * dQtdEmb))
                    If dValorPmuEst > 0 Then
                        dValorPmuEst = (((dValorPmuEst / (dValorPmuEst + dTotalEntrada)) * dValorPmuEst) / dtProd("qta_estoque"))
                    End If
                    PMU = (dPmu + dValorPmuEst)
                Else
                    If dValorPmuEst > 0 Then
                        PMU = ((dValorPmuEst + dTotalEntrada) / (dtProd("QTA_ESTOQUE") + (dQtdEnt * dQtdEmb)))
                    Else
                        If dTotalEntrada > 0 AndAlso dQtdEnt > 0 Then
                            PMU = (dTotalEntrada / (dQtdEnt * dQtdEmb))
                        End If
                    End If
                End If

            Else
                PMU = 0
            End If
        Catch ex As Exception
            ' Any failure, including a bad row value, is shown to the user and returned as 0.
            PMU = 0
            MessageBox.Show(ex.Message, "Erro PMU", MessageBoxButtons.OK,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        'valor de compra
        'qta compra
        'qta estoque
        'multiplicador
        'unid apres?
        'sta ativo?
        'cfop
        'perc desconto
        'perc base icm substituicao
        'perc frete/despesas
        'per
        'sPrdCustoPon
    End Function

    ' ICM: aliquota normal modal x base
    Public Shared Function ValorIcms(ByVal dBase As Decimal,
                                     ByVal dPerAlquota As Decimal,
                                     ByVal dVlrUnitario As Decimal) As Decimal
        ' The two steps equal (dBase - dVlrUnitario) * dPerAlquota / 100, the rate applied to the
        ' amount by which the base exceeds the unit value. Example: base 154, unit 100 and rate
        ' 18% give 27.72 - 18 = 9.72. A base below the unit value gives a negative result.
        Try
            ValorIcms = ((dBase * dPerAlquota) / 100)
            ValorIcms = (ValorIcms - ((dVlrUnitario * dPerAlquota) / 100))
        Catch ex As Exception
            ' A Decimal overflow returns 0 instead of propagating.
            ValorIcms = 0
        End Try
        'caso o icm esteja preso ao valor do produto informado
        'valor do icm neste caso eh subtraido do valor do produto
        'este pmedio eh que vai ser usado para alterar o custo medio do produto
        'apenas nesta ocasiao
    End Function

    ''' <summary>
    ''' Apportions freight and other charges to one item by its share of dValorTotal, then sums the
    ''' base, the unit value and those shares, handling dIcms according to sIcms.
    ''' </summary>
    Public Shared Function ValorLiquido(ByVal dIcms As Decimal, ByVal sIcms As String,
                                        ByVal dBase As Decimal, ByVal dVlrUnitario As Decimal,
                                        ByVal dFrete As Decimal, ByVal dOutros As Decimal,
                                        ByVal dValorTotal As Decimal) As Decimal
        Dim dPerFrete As Decimal = 0
        Dim dPerOutros As Decimal = 0
        Try
            ' perc do frete referente ao valor unitario
            If dFrete > 0 Then
                ' Example: a unit value of 50 out of a total of 200 is 25%, so freight of 20
                ' contributes 5. A dValorTotal of 0 with freight present throws, and the result is
                ' 0.
                dPerFrete = ((dVlrUnitario * 100) / dValorTotal)
                dPerFrete = ((dFrete * dPerFrete) / 100)
            End If
            ' perc de outros referente ao valor unitario
            If dOutros > 0 Then
                ' Same apportioning as freight. Zero or negative other charges leave their share
                ' at 0.
                dPerOutros = ((dVlrUnitario * 100) / dValorTotal)
                dPerOutros = ((dOutros * dPerOutros) / 100)
            End If

            ' "D" subtracts dIcms, "S" adds it, and any other code leaves it out. A Nothing sIcms
            ' throws on ToUpper, which yields 0.
            Select Case sIcms.ToUpper
                Case "D"
                    ValorLiquido = (((dBase + dVlrUnitario) + dPerFrete) + dPerOutros) - dIcms
                Case "S"
                    ValorLiquido = (((dIcms + dBase) + dVlrUnitario) + dPerFrete) + dPerOutros
                Case Else
                    ValorLiquido = (dBase + dVlrUnitario) + dPerFrete + dPerOutros
            End Select
        Catch ex As Exception
            ValorLiquido = 0
        End Try
    End Function
End Class
