' Turns ECF rows for a date range into SQL insert text and runs it one day at a time. For each day
' it reads two tables through ClassCaixa and maps their columns into TB_ECFC and TB_DADOS_ECF
' values, each stamped with ProPublicas.sCodLoja. ClassCommand turns each value into SQL, and the
' day's batch runs in one call through the form's shared oComando and _sqlAdapter. Processing
' stops at the first day whose batch fails.
Imports Almevik
Imports System.Text

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the result of the last batch that ran. It stays False when no day produced any
    ''' command or the final date is before the initial one. Any error is rethrown with an "Erro
    ''' ECF" prefix.
    ''' </summary>
    Private Function SaveEcfByPeriod(sDtInicial As String, sDtFinal As String) As Boolean
        Dim sDtAtu As String = New String(CType(String.Empty, Char()))
        Dim dtEcfC As DataTable = New DataTable
        Dim dtEcfD As DataTable = New DataTable
        Dim oEcfC As ClassEstrutura.TB_ECFC = Nothing
        Dim oEcfD As ClassEstrutura.TB_DADOS_ECF = Nothing

        Dim sComandos As StringBuilder = New StringBuilder
        Dim bRet As Boolean

        Try
            bRet = False
            ' The day count is inclusive. From day 1 to day 3, DateDiff gives 2 and i runs 0..2,
            ' so three days are processed.
            For i As Integer = 0 To CInt(DateDiff(DateInterval.Day, oData.SToD(sDtInicial), oData.SToD(sDtFinal)) + 1) - 1
                sDtAtu = oData.DToS(oData.SToD(sDtInicial).AddDays(i))

                ' Fresh tables are made each day, so if the fetch below throws, the empty tables
                ' mean nothing is inserted for that day instead of repeating the previous day's
                ' rows.
                dtEcfC = New DataTable
                dtEcfD = New DataTable
                ' Clearing the builder keeps each day's batch separate. Without it, earlier days
                ' would be executed again.
                sComandos.Clear()

                ' A failed fetch is swallowed, so that day is simply skipped.
                Try
                    dtEcfC = ClassCaixa.BuscaEcfc(sDtAtu)
                    dtEcfD = ClassCaixa.BuscaEcfd(sDtAtu)

                Catch ex As Exception
                End Try

                '------------------------------------------------------------------------------------------------------------------------------------------------------
                'INSERT TB_ECFC
                '------------------------------------------------------------------------------------------------------------------------------------------------------
                For iLinha As Integer = 0 To dtEcfC.Rows.Count - 1
                    ' Clears the value before each row. The decimal fields below are set only when
                    ' their column is non-empty, so without the reset they would keep the previous
                    ' row's numbers.
                    oEcfC = Nothing
                    Dim oRow As DataRow = dtEcfC.Rows(iLinha)

                    oEcfC.sCOD_LOJA = ProPublicas.sCodLoja
                    oEcfC.sCOO_FINAL = oRow.Item("ecf_cof").ToString.Trim
                    oEcfC.sCOO_INICIAL = oRow.Item("ecf_coi").ToString.Trim
                    oEcfC.sCOO_REDUCAOZ = oRow.Item("ecf_coz").ToString.Trim
                    oEcfC.sDTA_ECF = oRow.Item("ecf_dat").ToString.Trim
                    ' The reduction timestamp starts from the same date column as sDTA_ECF and
                    ' gets a time appended below.
                    oEcfC.sDTA_REDUCAO = oRow.Item("ecf_dat").ToString.Trim
                    ' A missing time or one shorter than four characters becomes midnight. For
                    ' example, "1230" is appended as " 1230", while "12" gives " 00:00:00".
                    If oRow.Item("ecf_hrz").ToString.Trim = String.Empty OrElse oRow.Item("ecf_hrz").ToString.Trim.Length < 4 Then
                        oEcfC.sDTA_REDUCAO &= " 00:00:00"
                    Else
                        oEcfC.sDTA_REDUCAO &= " " & oRow.Item("ecf_hrz").ToString.Trim
                    End If

                    oEcfC.sNRO_REDUCAOZ = oRow.Item("ecf_crz").ToString.Trim
                    oEcfC.sNRO_REINICIO = oRow.Item("ecf_cro").ToString.Trim
                    oEcfC.sNRO_SERIE = oRow.Item("ecf_nro").ToString.Trim
                    oEcfC.sNRO_TERMINAL = oRow.Item("ecf_trm").ToString.Trim
                    oEcfC.sNRO_VENDA_FINAL = oRow.Item("ecf_nvf").ToString.Trim
                    oEcfC.sNRO_VENDA_INICIAL = oRow.Item("ecf_nvi").ToString.Trim

                    ' Blank numeric columns are left at their reset value rather than passed to
                    ' Convert.ToDecimal, which would throw on an empty string.
                    If oRow.Item("ecf_gtf").ToString.Trim <> String.Empty Then
                        oEcfC.dNRO_GTFINAL = Convert.ToDecimal(oRow.Item("ecf_gtf"))
                    End If
                    If oRow.Item("ecf_gti").ToString.Trim <> String.Empty Then
                        oEcfC.dNRO_GTINICIAL = Convert.ToDecimal(oRow.Item("ecf_gti"))
                    End If
                    If oRow.Item("ecf_qtc").ToString.Trim <> String.Empty Then
                        oEcfC.dQTD_CANCELADO = Convert.ToDecimal(oRow.Item("ecf_qtc"))
                    End If
                    If oRow.Item("ecf_acr").ToString.Trim <> String.Empty Then
                        oEcfC.dVLR_ACRESCIMO = Convert.ToDecimal(oRow.Item("ecf_acr"))
                    End If
                    If oRow.Item("ecf_vdb").ToString.Trim <> String.Empty Then
                        oEcfC.dVLR_BRUTO = Convert.ToDecimal(oRow.Item("ecf_vdb"))
                    End If
                    If oRow.Item("ecf_vlc").ToString.Trim <> String.Empty Then
                        oEcfC.dVLR_CANCELAMENTO = Convert.ToDecimal(oRow.Item("ecf_vlc"))
                    End If
                    If oRow.Item("ecf_dsc").ToString.Trim <> String.Empty Then
                        oEcfC.dVLR_DESCONTO = Convert.ToDecimal(oRow.Item("ecf_dsc"))
                    End If
                    If oRow.Item("ecf_onf").ToString.Trim <> String.Empty Then
                        oEcfC.dVLR_NAO_FISCAL = Convert.ToDecimal(oRow.Item("ecf_onf"))
                    End If

                    sComandos.AppendLine(ClassCommand.InsertEcfc(oEcfC))
                    oRow = Nothing
                Next
                '------------------------------------------------------------------------------------------------------------------------------------------------------
                'INSERT TB_DADOS_ECF
                '------------------------------------------------------------------------------------------------------------------------------------------------------
                For iLinha As Integer = 0 To dtEcfD.Rows.Count - 1
                    ' Resets the detail value per row for the same reason as the header loop.
                    oEcfD = Nothing
                    Dim oRow As DataRow = dtEcfD.Rows(iLinha)

                    oEcfD.sCOD_LOJA = ProPublicas.sCodLoja
                    oEcfD.sCOD_TRIBUTADO = oRow.Item("ecf_cdt").ToString.Trim
                    oEcfD.sDTA_ECF = oRow.Item("ecf_dat").ToString.Trim
                    oEcfD.sNRO_SERIE = oRow.Item("ecf_nro").ToString.Trim
                    oEcfD.sNRO_TERMINAL = oRow.Item("ecf_trm").ToString.Trim

                    If oRow.Item("ecf_trb").ToString.Trim <> String.Empty Then
                        ' The rate column is stored as a percentage and is converted to a fraction
                        ' here. For example, 18 becomes 0.18.
                        oEcfD.dPER_TRIBUTACAO = Convert.ToDecimal(oRow.Item("ecf_trb")) / 100
                    End If
                    If oRow.Item("ecf_icm").ToString.Trim <> String.Empty Then
                        oEcfD.dVLR_ICM = Convert.ToDecimal(oRow.Item("ecf_icm"))
                    End If
                    If oRow.Item("ecf_vlr").ToString.Trim <> String.Empty Then
                        oEcfD.dVLR_VENDA = Convert.ToDecimal(oRow.Item("ecf_vlr"))
                    End If

                    oRow = Nothing
                    sComandos.AppendLine(ClassCommand.InsertEcfd(oEcfD))
                Next

                ' A day with no rows in either table produces no command, so nothing runs and bRet
                ' keeps its previous value.
                If sComandos.ToString <> String.Empty Then
                    oComando.CommandText = sComandos.ToString
                    bRet = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

                    ' A failed batch stops the loop, so later days are not sent and False is
                    ' returned.
                    If bRet = False Then Exit For
                End If
            Next
        Catch ex As Exception
            ' Only the message is kept in the new exception, so the original stack trace is lost
            ' to callers.
            Throw New Exception("Erro ECF" & vbCrLf & ex.Message)
        End Try

        Return bRet
    End Function
End Class
