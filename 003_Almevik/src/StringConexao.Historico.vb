' Builds, without running it, a T-SQL batch that reports quantities sold and received per store
' and product. It covers twelve calendar-month buckets and four half-month windows ending at the
' DTA_FATURAMENTO date of the drEmpresa row, and also lists up to five recent receipt lines per
' product. Historico first derives the date windows from Auxiliares.Publicas.drEmpresa. It then
' splices them as quoted literals into the SQL text, along with the caller's store, product and
' extra-condition filters. The batch fills temp table #TESTE with one summary row per store and
' product and stages matching receipts in #COMPRAS2. It then copies the newest five receipts per
' summary row into #COMPRAS and returns both tables as two result sets before dropping them. The
' temp tables live only for the batch, so the returned text must run as one batch on one
' connection.
Imports Auxiliares
Imports Conexao
Imports System.Web

Partial Public Class StringConexao

#Region "PRODUTOS"

    ''' <summary>
    ''' Returns the SQL text only; nothing is executed here. sCodLoja is matched with '=', so it
    ''' must name one store. sCodProd feeds an IN list. sCondicao is appended verbatim as an extra
    ''' predicate, so it must be valid SQL over the tables joined in the #TESTE select. An empty
    ''' string for any of the three skips that filter. If the drEmpresa row or its DTA_FATURAMENTO
    ''' is missing, every date string below stays empty, the date filters are not appended, and the
    ''' window literals inside the CASE expressions are empty.
    ''' </summary>
    Public Shared Function Historico(ByVal sCodLoja As String, ByVal sCodProd As String, ByVal sCondicao As String) As String
        Dim sSQL As String
        Dim dtaFinalEmpresa As Date = Nothing
        Dim dtaPeriodoAux As Date = Nothing
        Dim dtaMesAux As Date = Nothing
        Dim intMes As Integer
        Dim intQtdDiasMes As Integer
        ' There is one start/end pair per calendar month number. PR_INI_n and PR_FIM_n always hold
        ' month n (1 = January), not the n-th month back, so VDA01 and CPA01 in the result are
        ' January figures whichever year they fall in. Each pair starts as an empty string and is
        ' filled by the monthly loop below.
        Dim PR_INI_1 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_1 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_2 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_2 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_3 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_3 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_4 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_4 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_5 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_5 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_6 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_6 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_7 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_7 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_8 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_8 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_9 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_9 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_10 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_10 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_11 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_11 As String = New String(CType(String.Empty, Char()))
        Dim PR_INI_12 As String = New String(CType(String.Empty, Char()))
        Dim PR_FIM_12 As String = New String(CType(String.Empty, Char()))
        ' These are the start and end dates of the four half-month windows and their text labels.
        ' Q1 is the most recent window and Q4 the oldest. Only Q1 has an explicit end variable,
        ' because each older window ends exactly where the next newer one starts.
        Dim Q1_INI_1 As String = New String(CType(String.Empty, Char()))
        Dim Q1_FIM_1 As String = New String(CType(String.Empty, Char()))
        Dim Q1_T As String = New String(CType(String.Empty, Char()))
        Dim Q2_INI_1 As String = New String(CType(String.Empty, Char()))
        Dim Q2_T As String = New String(CType(String.Empty, Char()))
        Dim Q3_INI_1 As String = New String(CType(String.Empty, Char()))
        Dim Q3_T As String = New String(CType(String.Empty, Char()))
        Dim Q4_INI_1 As String = New String(CType(String.Empty, Char()))
        Dim Q4_T As String = New String(CType(String.Empty, Char()))
        ' QUINZENA_ATUAL is "1" or "2" for the half of the month in which Q1 ends. Q_FINAL and
        ' PERIODO bound the whole query range. They stay empty when there is no date to work from,
        ' and the later "<> String.Empty" checks rely on that to skip the range filters.
        Dim QUINZENA_ATUAL As String = New String(CType(String.Empty, Char()))
        Dim Q_FINAL As String = New String(CType(String.Empty, Char()))
        Dim PERIODO As String = New String(CType(String.Empty, Char()))
        Dim hojeDia As Integer
        ' Every date/text conversion below goes through this helper. The code relies on DToS
        ' putting year and month in its first six characters, because it appends a day number to
        ' that prefix to build dates.
        Dim oData As New Auxiliares.Data

        ' dtaQuinzenaRef is the last day of the newest half-month that has closed. Aux1 to Aux4
        ' are the end days of the four half-months before it, each derived from the previous one.
        Dim dtaQuinzenaRef As Date
        Dim dtaQuinzenaRefAux1 As Date
        Dim dtaQuinzenaRefAux2 As Date
        Dim dtaQuinzenaRefAux3 As Date
        Dim dtaQuinzenaRefAux4 As Date
        ' This is the number of days to step back from one half-month end to the previous one; it
        ' is set anew in each step.
        Dim iDiasDecrementarAux As Integer

        Try

            ' All date windows depend on DTA_FATURAMENTO. Without it the SQL is still built and
            ' returned, but with no date bounds.
            If Auxiliares.Publicas.drEmpresa IsNot Nothing AndAlso Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO") IsNot DBNull.Value Then

                dtaFinalEmpresa = CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))

                ' This is the upper bound of the whole report: the last second of the
                ' DTA_FATURAMENTO day. Both WHERE clauses use it.
                Q_FINAL = oData.DToS(CType(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"), Date)) & " 23:59:59"

                ' Walks back twelve months from the DTA_FATURAMENTO date, with i = 0 being its own
                ' month. Twelve consecutive months contain each calendar month exactly once, so
                ' every PR pair gets assigned. Example: for 2024-03-10, i = 0 fills the March pair
                ' and i = 1 fills February, which ends on day 29 because 2024 is a leap year. i =
                ' 11 lands on April 2023 and fills the April pair.
                For i As Integer = 0 To 11

                    ' AddMonths clamps the day when the target month is shorter, e.g. 2024-03-31
                    ' minus one month is 2024-02-29. Only the year and month are used afterwards,
                    ' so the clamping does not affect the buckets.
                    dtaPeriodoAux = dtaFinalEmpresa.AddMonths((i * -1))

                    ' PERIODO keeps the day of the month. For a DTA_FATURAMENTO of 2024-03-10 it
                    ' is 2023-04-10, and it becomes the lower bound of both WHERE clauses.
                    If i = 11 Then
                        PERIODO = oData.DToS(dtaPeriodoAux)
                    End If

                    intMes = dtaPeriodoAux.Month

                    intQtdDiasMes = Date.DaysInMonth(dtaPeriodoAux.Year, dtaPeriodoAux.Month)

                    ' The branch is chosen by calendar month rather than by i, so the loop order
                    ' has no effect on which variable is filled.
                    Select Case intMes

                        Case 1
                            PR_INI_1 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            ' intQtdDiasMes is concatenated as a number, so the end bound is the
                            ' year-month prefix plus 28, 29, 30 or 31 and the time 23:59:59: the
                            ' last second of that month.
                            PR_FIM_1 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 2
                            PR_INI_2 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_2 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 3
                            PR_INI_3 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_3 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 4
                            PR_INI_4 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_4 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 5
                            PR_INI_5 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_5 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 6
                            PR_INI_6 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_6 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 7
                            PR_INI_7 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_7 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 8
                            PR_INI_8 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_8 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 9
                            PR_INI_9 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_9 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 10
                            PR_INI_10 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_10 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 11
                            PR_INI_11 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_11 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"
                        Case 12
                            PR_INI_12 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & "01"
                            PR_FIM_12 = oData.DToS(dtaPeriodoAux).Substring(0, 6) & intQtdDiasMes & " 23:59:59"

                    End Select

                Next


                'QUINZENAS
                hojeDia = oData.DToDT(CDate(Auxiliares.Publicas.drEmpresa.Item("dta_faturamento"))).Day

                ' Chooses the end of the newest half-month that closed before the DTA_FATURAMENTO
                ' day. On day 1 or 16 it takes the day before, which is the last day of the
                ' previous month or the 15th. On day 17 or later it takes the 15th of the same
                ' month. On days 2 to 15 it takes the last day of the previous month. Example:
                ' 2024-03-10 gives 2024-02-29, and 2024-03-20 gives 2024-03-15.
                If hojeDia = 16 OrElse hojeDia = 1 Then
                    dtaQuinzenaRef = oData.DToDT(CDate(Auxiliares.Publicas.drEmpresa.Item("dta_faturamento"))).AddDays(-1)
                ElseIf hojeDia > 16 Then

                    ' The year-month prefix plus "15", parsed back by SToD, gives the 15th of the
                    ' same month.
                    dtaQuinzenaRef = oData.SToD((oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("dta_faturamento"))).Substring(0, 6) & "15"))
                Else
                    ' Going back one month and then using DaysInMonth gives the previous month's
                    ' last day even when that month is shorter, e.g. 2024-03-10 gives 2024-02-29.
                    dtaMesAux = oData.DToDT(CDate(Auxiliares.Publicas.drEmpresa.Item("dta_faturamento"))).AddMonths(-1)
                    intQtdDiasMes = Date.DaysInMonth(dtaMesAux.Year, dtaMesAux.Month)
                    dtaQuinzenaRef = oData.SToD(oData.DToS(dtaMesAux).Substring(0, 6) & CStr(intQtdDiasMes))
                End If

                ' Each pass steps back one half-month from the end found in the pass before, so
                ' the four cases must run in order 1 to 4. From a 15th or a 30th it goes back 15
                ' days, and from a 31st it goes back 16. From any other day it goes back day Mod
                ' 15, which lands on the 15th. Trace from 2024-03-15: minus 15 gives 2024-02-29;
                ' 29 Mod 15 = 14 gives 2024-02-15; minus 15 gives 2024-01-31; minus 16 gives
                ' 2024-01-15.
                For i As Integer = 1 To 4

                    Select Case i
                        Case 1
                            ' From a 15th or a 30th, a fixed 15 days reaches the previous
                            ' half-month end. For example, 2024-04-30 goes to 2024-04-15, and
                            ' 2024-04-15 goes to 2024-03-31.
                            If dtaQuinzenaRef.Day <> 15 AndAlso dtaQuinzenaRef.Day <> 30 Then

                                If dtaQuinzenaRef.Day = 31 Then
                                    ' A 31st needs 16 days to reach the 15th of the same month. 31
                                    ' Mod 15 would give 1 and stop on the 30th.
                                    iDiasDecrementarAux = 16
                                Else
                                    ' This covers month ends on the 28th and 29th: 28 Mod 15 = 13
                                    ' and 29 Mod 15 = 14 both land on the 15th.
                                    iDiasDecrementarAux = dtaQuinzenaRef.Day Mod 15
                                End If
                                dtaQuinzenaRefAux1 = dtaQuinzenaRef.AddDays(-iDiasDecrementarAux)
                            Else
                                dtaQuinzenaRefAux1 = dtaQuinzenaRef.AddDays(-15)
                            End If
                        Case 2
                            ' Same step rule as above, going from Aux1 to Aux2.
                            If dtaQuinzenaRefAux1.Day <> 15 AndAlso dtaQuinzenaRefAux1.Day <> 30 Then

                                If dtaQuinzenaRefAux1.Day = 31 Then
                                    iDiasDecrementarAux = 16
                                Else
                                    iDiasDecrementarAux = dtaQuinzenaRefAux1.Day Mod 15
                                End If
                                dtaQuinzenaRefAux2 = dtaQuinzenaRefAux1.AddDays(-iDiasDecrementarAux)
                            Else
                                dtaQuinzenaRefAux2 = dtaQuinzenaRefAux1.AddDays(-15)
                            End If

                        Case 3
                            ' Same step rule, going from Aux2 to Aux3.
                            If dtaQuinzenaRefAux2.Day <> 15 AndAlso dtaQuinzenaRefAux2.Day <> 30 Then

                                If dtaQuinzenaRefAux2.Day = 31 Then
                                    iDiasDecrementarAux = 16
                                Else
                                    iDiasDecrementarAux = dtaQuinzenaRefAux2.Day Mod 15
                                End If
                                dtaQuinzenaRefAux3 = dtaQuinzenaRefAux2.AddDays(-iDiasDecrementarAux)
                            Else
                                dtaQuinzenaRefAux3 = dtaQuinzenaRefAux2.AddDays(-15)
                            End If

                        Case 4
                            ' Same step rule, going from Aux3 to Aux4; Aux4 is used only as the
                            ' exclusive start of Q4.
                            If dtaQuinzenaRefAux3.Day <> 15 AndAlso dtaQuinzenaRefAux3.Day <> 30 Then

                                If dtaQuinzenaRefAux3.Day = 31 Then
                                    iDiasDecrementarAux = 16
                                Else
                                    iDiasDecrementarAux = dtaQuinzenaRefAux3.Day Mod 15
                                End If
                                dtaQuinzenaRefAux4 = dtaQuinzenaRefAux3.AddDays(-iDiasDecrementarAux)
                            Else
                                dtaQuinzenaRefAux4 = dtaQuinzenaRefAux3.AddDays(-15)
                            End If
                    End Select

                Next

                ' A reference day of 16 or later (30, 31, 28 or 29) means dtaQuinzenaRef closes
                ' the second half of its month.
                If dtaQuinzenaRef.Day > 15 Then
                    QUINZENA_ATUAL = "2"
                Else
                    QUINZENA_ATUAL = "1"
                End If

                ' Q1 and Q3 are two half-months apart, so they always share the same half number,
                ' and Q2 and Q4 get the other one. The loop sets the first pair in pass 0 and the
                ' second pair in pass 1.
                For iQ As Integer = 0 To 1
                    Select Case iQ
                        Case 0
                            ' The trailing space separates the half number from the month text
                            ' appended below.
                            Q1_T = QUINZENA_ATUAL & "º Quinzena "
                            Q3_T = QUINZENA_ATUAL & "º Quinzena "
                        Case 1
                            If Convert.ToInt32(QUINZENA_ATUAL) = 1 Then
                                Q2_T = "2º Quinzena "
                                Q4_T = "2º Quinzena "
                            Else
                                Q2_T = "1º Quinzena "
                                Q4_T = "1º Quinzena "
                            End If

                    End Select
                Next


                ' Q1 runs from after Aux1 to dtaQuinzenaRef, Q2 from after Aux2 to Aux1, and so
                ' on, so each window's start variable is the next older window's end. Each label
                ' takes the month of its window's end day.
                Q1_FIM_1 = oData.DToS(dtaQuinzenaRef)
                ' VerificaMes receives the month number of the window's end day, and its text
                ' completes the label stored in the matching *_MES column.
                Q1_T += VerificaMes(dtaQuinzenaRef.Month)
                Q1_INI_1 = oData.DToS(dtaQuinzenaRefAux1)
                Q2_T += VerificaMes(dtaQuinzenaRefAux1.Month)
                Q2_INI_1 = oData.DToS(dtaQuinzenaRefAux2)
                Q3_T += VerificaMes(dtaQuinzenaRefAux2.Month)
                Q3_INI_1 = oData.DToS(dtaQuinzenaRefAux3)
                ' Q4's label uses the month of Aux3, which is the day Q4 ends.
                Q4_T += VerificaMes(dtaQuinzenaRefAux3.Month)
                Q4_INI_1 = oData.DToS(dtaQuinzenaRefAux4)


            End If
            ' From here the method only assembles text. Date variables are embedded as quoted
            ' literals, so SQL Server must be able to parse their DToS format as a date under the
            ' connection's settings.
            sSQL = ""
            ' @ICOUNT and @MAX drive the per-row WHILE loop near the end. @COLLATE and @TABLE feed
            ' the dynamic collation change.
            sSQL += "DECLARE @ICOUNT INT, @MAX AS INT, @COLLATE VARCHAR(100), @TABLE NVARCHAR(MAX)" & vbCrLf
            sSQL += vbCrLf
            ' #TESTE holds one row per store and product. Each row carries twelve monthly sales
            ' (VDA) and receipt (CPA) totals, four half-month sales and receipt totals with their
            ' labels, and ORDEM, the 1-based row index that the loop walks.
            sSQL += " CREATE TABLE #TESTE(" & vbCrLf
            sSQL += " COD_LOJA VARCHAR(4)," & vbCrLf
            sSQL += " COD_PRODUTO VARCHAR(14), " & vbCrLf
            sSQL += " DSC_PRODUTO VARCHAR(50), " & vbCrLf
            sSQL += " VDA01 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA01 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA02 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA02 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA03 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA03 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA04 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA04 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA05 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA05 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA06 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA06 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA07 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA07 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA08 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA08 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA09 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA09 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA10 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA10 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA11 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA11 DECIMAL(14,4)," & vbCrLf
            sSQL += " VDA12 DECIMAL(14,4)," & vbCrLf
            sSQL += " CPA12 DECIMAL(14,4)," & vbCrLf
            sSQL += " PRIMEIRA_VENDA DECIMAL(14,4), " & vbCrLf
            sSQL += " PRIMEIRA_COMPRA DECIMAL(14,4), " & vbCrLf
            sSQL += " PRIMEIRO_MES VARCHAR(50), " & vbCrLf
            sSQL += " SEGUNDA_VENDA DECIMAL(14,4), " & vbCrLf
            sSQL += " SEGUNDA_COMPRA DECIMAL(14,4), " & vbCrLf
            sSQL += " SEGUNDO_MES VARCHAR(50), " & vbCrLf
            sSQL += " TERCEIRA_VENDA DECIMAL(14,4), " & vbCrLf
            sSQL += " TERCEIRA_COMPRA DECIMAL(14,4), " & vbCrLf
            sSQL += " TERCEIRO_MES VARCHAR(50), " & vbCrLf
            sSQL += " QUARTA_VENDA DECIMAL(14,4), " & vbCrLf
            sSQL += " QUARTA_COMPRA DECIMAL(14,4), " & vbCrLf
            sSQL += " QUARTO_MES VARCHAR(50), " & vbCrLf
            sSQL += " ORDEM INT) " & vbCrLf
            ' #COMPRAS is the final output of up to five receipt lines per #TESTE row. Its
            ' IDE_SEQFIS is the 1-based rank by date, newest first.
            sSQL += " CREATE TABLE #COMPRAS(
 NRO_NOTA VARCHAR(20), 
 DSC_FANTASIA VARCHAR(50), 
 QTD_PEDIDO DECIMAL (12,4), 
 DTA_MOVIMENTACAO DATETIME, 
 QTD_EMBALAGEM DECIMAL (12,4),
 VLR_ITEM DECIMAL (12,4),
 VLR_LIQUIDO DECIMAL (12,4),
 VLR_DESC_TOTAL DECIMAL (12,4),
 VLR_SUBSTITUICAO DECIMAL (12,4),
 VLR_IPI DECIMAL (12,4),
 VLR_PMU DECIMAL (12,4),
 VLR_FCP DECIMAL (12,4),
 QTA_EMBALAGEM DECIMAL (12,4),
 VALOR_COMPRA DECIMAL (12,4),
 VALOR_VENDA DECIMAL (12,4),
 COD_PRODUTO VARCHAR(14),
 COD_LOJA VARCHAR(4),
 IDE_SEQFIS INT)
"
            ' #COMPRAS2 is a staging table holding every qualifying receipt line; #COMPRAS is
            ' filled from it one #TESTE row at a time.
            sSQL += "CREATE TABLE #COMPRAS2(
 NRO_NOTA VARCHAR(20), 
 DSC_FANTASIA VARCHAR(50), 
 QTD_PEDIDO DECIMAL (12,4), 
 DTA_MOVIMENTACAO DATETIME, 
 QTD_EMBALAGEM DECIMAL (12,4),
 VLR_ITEM DECIMAL (12,4),
 VLR_LIQUIDO DECIMAL (12,4),
 VLR_DESC_TOTAL DECIMAL (12,4),
 VLR_SUBSTITUICAO DECIMAL (12,4),
 VLR_IPI DECIMAL (12,4),
 VLR_PMU DECIMAL (12,4),
 VLR_FCP DECIMAL (12,4),
 QTA_EMBALAGEM DECIMAL (12,4),
 VALOR_COMPRA DECIMAL (12,4),
 VALOR_VENDA DECIMAL (12,4),
 COD_PRODUTO VARCHAR(14),
 COD_LOJA VARCHAR(4),
 IDE_SEQFIS INT)
"
            ' Picks one collation used by the TB_ITENS_MOVIMENTACAO text columns; if they differ,
            ' it takes the alphabetically first.
            sSQL += "SELECT @COLLATE = (SELECT TOP 1 COLLATION_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'TB_ITENS_MOVIMENTACAO' AND COLLATION_NAME IS NOT NULL ORDER BY COLLATION_NAME) " & vbCrLf
            ' Temp tables get tempdb's default collation, which can differ from the database's.
            ' Giving their text columns the collation of TB_ITENS_MOVIMENTACAO keeps the later IN
            ' and = comparisons between temp and permanent tables from raising a collation
            ' conflict. The ALTER statements are built as text because COLLATE does not accept a
            ' variable.
            sSQL += "SELECT @TABLE = 'ALTER TABLE #COMPRAS ALTER COLUMN NRO_NOTA VARCHAR(20) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #COMPRAS ALTER COLUMN DSC_FANTASIA VARCHAR(50) COLLATE  ' + @COLLATE +" & vbCrLf &
                    "' ALTER TABLE #COMPRAS ALTER COLUMN COD_PRODUTO VARCHAR(14) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #COMPRAS ALTER COLUMN COD_LOJA VARCHAR(4) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #COMPRAS2 ALTER COLUMN NRO_NOTA VARCHAR(20) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #COMPRAS2 ALTER COLUMN DSC_FANTASIA VARCHAR(50) COLLATE  ' + @COLLATE +" & vbCrLf &
                    "' ALTER TABLE #COMPRAS2 ALTER COLUMN COD_PRODUTO VARCHAR(14) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #COMPRAS2 ALTER COLUMN COD_LOJA VARCHAR(4) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #TESTE ALTER COLUMN COD_LOJA VARCHAR(4) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #TESTE ALTER COLUMN COD_PRODUTO VARCHAR(14) COLLATE  ' + @COLLATE + " & vbCrLf &
                    "' ALTER TABLE #TESTE ALTER COLUMN DSC_PRODUTO VARCHAR(50) COLLATE  ' + @COLLATE " & vbCrLf
            ' The ALTERs run here, before any row is inserted into the three tables.
            sSQL += "EXEC SP_EXECUTESQL @TABLE " & vbCrLf
            ' The column list and the SELECT list are matched by position, not by alias. So the
            ' four label columns, all aliased PRIMEIRO_MES, still land in PRIMEIRO_MES,
            ' SEGUNDO_MES, TERCEIRO_MES and QUARTO_MES, and IDE_SEQFIS lands in ORDEM. Sales sum
            ' QTD_PEDIDO for V lines that are not C, with D lines negated. Receipts multiply R
            ' quantities by the line's QTD_EMBALAGEM, or by the store's QTA_EMBALAGEM when that is
            ' null or 0 (e.g. 3 × 12 = 36). Monthly windows are inclusive at both ends; half-month
            ' windows exclude both boundary instants.
            sSQL += "INSERT INTO #TESTE (" & vbCrLf &
                    "COD_LOJA," & vbCrLf &
                    "COD_PRODUTO," & vbCrLf &
                    "DSC_PRODUTO," & vbCrLf &
                    "VDA01," & vbCrLf &
                    "CPA01," & vbCrLf &
                    "VDA02," & vbCrLf &
                    "CPA02," & vbCrLf &
                    "VDA03," & vbCrLf &
                    "CPA03," & vbCrLf &
                    "VDA04," & vbCrLf &
                    "CPA04," & vbCrLf &
                    "VDA05," & vbCrLf &
                    "CPA05," & vbCrLf &
                    "VDA06," & vbCrLf &
                    "CPA06," & vbCrLf &
                    "VDA07," & vbCrLf &
                    "CPA07," & vbCrLf &
                    "VDA08," & vbCrLf &
                    "CPA08," & vbCrLf &
                    "VDA09," & vbCrLf &
                    "CPA09," & vbCrLf &
                    "VDA10," & vbCrLf &
                    "CPA10," & vbCrLf &
                    "VDA11," & vbCrLf &
                    "CPA11," & vbCrLf &
                    "VDA12," & vbCrLf &
                    "CPA12," & vbCrLf &
                    "PRIMEIRA_VENDA," & vbCrLf &
                    "PRIMEIRA_COMPRA," & vbCrLf &
                    "PRIMEIRO_MES," & vbCrLf &
                    "SEGUNDA_VENDA," & vbCrLf &
                    "SEGUNDA_COMPRA," & vbCrLf &
                    "SEGUNDO_MES," & vbCrLf &
                    "TERCEIRA_VENDA," & vbCrLf &
                    "TERCEIRA_COMPRA," & vbCrLf &
                    "TERCEIRO_MES," & vbCrLf &
                    "QUARTA_VENDA," & vbCrLf &
                    "QUARTA_COMPRA," & vbCrLf &
                    "QUARTO_MES," & vbCrLf &
                    "ORDEM)" & vbCrLf &
                    "(( Select " & vbCrLf &
                    " TB_PRODUTO_ESTOQUE.COD_LOJA," & vbCrLf &
                    " TB_PRODUTO_BASICO.COD_PRODUTO," & vbCrLf &
                    " TB_PRODUTO_BASICO.DSC_PRODUTO," & vbCrLf &
        " SUM(Case When DTA_MOVIMENTACAO >= '" & PR_INI_1 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_1 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA01," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_1 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_1 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA01," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_2 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_2 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA02," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_2 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_2 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA02," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_3 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_3 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA03," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_3 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_3 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA03," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_4 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_4 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA04," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_4 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_4 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA04," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_5 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_5 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA05," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_5 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_5 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA05," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_6 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_6 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA06," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_6 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_6 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA06," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_7 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_7 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA07," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_7 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_7 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA07," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_8 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_8 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA08," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_8 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_8 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA08," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_9 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_9 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA09," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_9 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_9 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA09," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_10 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_10 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA10," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_10 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_10 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA10," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_11 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_11 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA11," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_11 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_11 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA11," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_12 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_12 & "' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) VDA12," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO >= '" & PR_INI_12 & "' AND DTA_MOVIMENTACAO <= '" & PR_FIM_12 & "' AND FLG_MOVIMENTACAO = 'R' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO* CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END) CPA12," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO > '" & Q1_INI_1 & " 23:59:59' AND DTA_MOVIMENTACAO < '" & Q1_FIM_1 & " 23:59:59' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) primeira_venda," & vbCrLf &
        " SUM(Case When DTA_MOVIMENTACAO > '" & Q1_INI_1 & " 23:59:59' And DTA_MOVIMENTACAO < '" & Q1_FIM_1 & " 23:59:59' And FLG_MOVIMENTACAO = 'R'  THEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) * (CASE WHEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) END) ELSE 0 END) primeira_compra," & vbCrLf &
        " '" & Q1_T & "' AS PRIMEIRO_MES, " & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO > '" & Q2_INI_1 & " 23:59:59' AND DTA_MOVIMENTACAO < '" & Q1_INI_1 & " 23:59:59' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) SEGUNDA_venda," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO > '" & Q2_INI_1 & " 23:59:59' And DTA_MOVIMENTACAO < '" & Q1_INI_1 & " 23:59:59' And FLG_MOVIMENTACAO = 'R'  THEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) * (CASE WHEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) END) ELSE 0 END) SEGUNDA_compra," & vbCrLf &
        " '" & Q2_T & "' AS PRIMEIRO_MES, " & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO > '" & Q3_INI_1 & " 23:59:59' AND DTA_MOVIMENTACAO < '" & Q2_INI_1 & " 23:59:59' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) TERCEIRA_venda," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO > '" & Q3_INI_1 & " 23:59:59' And DTA_MOVIMENTACAO < '" & Q2_INI_1 & " 23:59:59' And FLG_MOVIMENTACAO = 'R'  THEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) * (CASE WHEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) END) ELSE 0 END) TERCEIRA_compra," & vbCrLf &
        " '" & Q3_T & "' AS PRIMEIRO_MES, " & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO > '" & Q4_INI_1 & " 23:59:59' AND DTA_MOVIMENTACAO < '" & Q3_INI_1 & " 23:59:59' AND FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO <> 'C' THEN CASE WHEN STS_ITEM_MOVIMENTACAO = 'D' THEN TB_ITENS_MOVIMENTACAO.QTD_PEDIDO * -1 ELSE TB_ITENS_MOVIMENTACAO.QTD_PEDIDO END ELSE 0 END) QUARTA_venda," & vbCrLf &
        " SUM(CASE WHEN DTA_MOVIMENTACAO > '" & Q4_INI_1 & " 23:59:59' AND DTA_MOVIMENTACAO < '" & Q3_INI_1 & " 23:59:59' AND FLG_MOVIMENTACAO = 'R'  THEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) * (CASE WHEN ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) = 0 THEN TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM ELSE ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) END) ELSE 0 END) QUARTA_compra," & vbCrLf &
        " '" & Q4_T & "' AS PRIMEIRO_MES, " & vbCrLf
            ' ROW_NUMBER is evaluated after GROUP BY, so each store/product group gets one number,
            ' from 1 to N in description order with no gaps. The WHILE loop depends on this.
            sSQL += " ROW_NUMBER() OVER( ORDER BY TB_PRODUTO_BASICO.DSC_PRODUTO ) AS IDE_SEQFIS " & vbCrLf
            ' Only TB_PRODUTO_BASICO, TB_PRODUTO_ESTOQUE and TB_ITENS_MOVIMENTACAO supply selected
            ' or summed columns. The other joined tables add none, but sCondicao can filter on
            ' their columns.
            sSQL += " FROM TB_PRODUTO_BASICO (NOLOCK)" & vbCrLf &
                    " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) ON" & vbCrLf &
                    " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf &
                    " LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK) ON   " & vbCrLf &
                    " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf &
                    " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON   " & vbCrLf &
                    " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
                    " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON   " & vbCrLf &
                    " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbCrLf &
                    " TB_PRODUTO_RELACIONA.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_DETALHE (NOLOCK) ON " & vbCrLf &
                    " TB_PRODUTO_DETALHE.COD_DETALHE = TB_PRODUTO_RELACIONA.COD_DETALHE " & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON  " & vbCrLf &
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) ON" & vbCrLf &
                    " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                    " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                    " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO IN ('V','R') " & vbCrLf &
                    " LEFT OUTER JOIN TB_NOTA (NOLOCK) ON " & vbCrLf &
                    " TB_NOTA.NRO_NOTA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND" & vbCrLf &
                    " TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                    " TB_NOTA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf
            ' Testing FLG_MOVIMENTACAO in the WHERE drops rows without a V or R movement, so a
            ' product with no such movement never appears. Because the text now contains WHERE,
            ' every IndexOf check below finds it and appends AND.
            sSQL += " WHERE " & vbCrLf &
                    " FLG_MOVIMENTACAO IN ('V','R') " & vbCrLf
            If sCodLoja <> String.Empty Then
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND " & vbCrLf
                Else
                    sSQL &= " WHERE " & vbCrLf
                End If
                ' A value without an apostrophe is quoted, so 1 becomes '1'. A value that already
                ' contains one is used exactly as given.
                If sCodLoja.IndexOf("'") < 0 Then sCodLoja = "'" & sCodLoja & "'"
                sSQL &= " TB_PRODUTO_ESTOQUE.COD_LOJA = (" & sCodLoja & ") "
            End If
            ' Unlike the store filter, this one uses IN, so several product codes can be passed at
            ' once.
            If sCodProd <> String.Empty Then
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND " & vbCrLf
                Else
                    sSQL &= " WHERE " & vbCrLf
                End If
                ' Plain input is quoted as one literal, so 10,20 becomes '10,20' and matches a
                ' single code. To match several codes, pass them already quoted, as '10','20'.
                If sCodProd.IndexOf("'") < 0 Then sCodProd = "'" & sCodProd & "'"
                sSQL &= " TB_PRODUTO_ESTOQUE.COD_PRODUTO in (" & sCodProd & ") " & vbCrLf
            End If

            ' The condition is appended exactly as given, without parentheses. A condition
            ' containing OR therefore combines with the preceding ANDs by normal SQL precedence
            ' unless the caller wraps it.
            If sCondicao <> String.Empty Then
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND " & vbCrLf
                Else
                    sSQL &= " WHERE " & vbCrLf
                End If
                sSQL += sCondicao
            End If

            ' This is the lower bound of the whole scan. It sits in the WHERE, so no movement
            ' before PERIODO reaches any monthly or half-month sum.
            If PERIODO <> String.Empty Then
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND " & vbCrLf
                Else
                    sSQL &= " WHERE " & vbCrLf
                End If

                sSQL &= " DTA_MOVIMENTACAO >= '" & PERIODO & "' " & vbCrLf
            End If

            ' This is the upper bound of the whole scan, at 23:59:59 on the DTA_FATURAMENTO day,
            ' inclusive.
            If Q_FINAL <> String.Empty Then
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND " & vbCrLf
                Else
                    sSQL &= " WHERE " & vbCrLf
                End If

                sSQL &= " DTA_MOVIMENTACAO <= '" & Q_FINAL & "' " & vbCrLf
            End If

            ' Closes the double parentheses opened before Select. The group key includes COD_LOJA,
            ' so a product stocked in two stores yields two #TESTE rows.
            sSQL += " GROUP BY TB_PRODUTO_BASICO.COD_PRODUTO, TB_PRODUTO_BASICO.DSC_PRODUTO, TB_PRODUTO_ESTOQUE.COD_LOJA ))" & vbCrLf
            ' @MAX is the highest ORDEM. With no #TESTE rows it is NULL, so "@ICOUNT <= NULL" is
            ' not true and the loop below runs zero times.
            sSQL += "SELECT @ICOUNT = 1, @MAX = (SELECT MAX(ORDEM) FROM #TESTE)" & vbCrLf

            'INSERINDO PRODUTOS COM COMPRAS NA TABELA TEMPORÁRIA DE COMPRAS DO ÚLTIMOS 5
            sSQL += "INSERT INTO #COMPRAS2(
           NRO_NOTA, 
		   DSC_FANTASIA , 
		   QTD_PEDIDO , 
		   DTA_MOVIMENTACAO , 
		   QTD_EMBALAGEM,
		   VLR_ITEM,
		   VLR_LIQUIDO,
		   VLR_DESC_TOTAL,
		   VLR_SUBSTITUICAO,
		   VLR_IPI,
		   VLR_PMU,
           VLR_FCP,
		   QTA_EMBALAGEM,
		   VALOR_COMPRA,
		   VALOR_VENDA,
		   COD_PRODUTO,
		   COD_LOJA,
		   IDE_SEQFIS)
	((SELECT 
    TB_NOTA.NRO_NOTA, 
    TB_FABRICANTE.DSC_FANTASIA, 
    SUM(ISNULL(IM.QTD_PEDIDO,0)) As QTD_PEDIDO, 
    IM.DTA_MOVIMENTACAO, 
    ISNULL(IM.QTD_EMBALAGEM,1) As QTD_EMBALAGEM,
    CONVERT(DECIMAL(12,2),ROUND(ISNULL(IM.VLR_ITEM,0),2,1)) As VLR_ITEM,
    SUM(ISNULL(IM.VLR_LIQUIDO,0)) As VLR_LIQUIDO,
    CONVERT(DECIMAL(12,2),ROUND(ISNULL(IM.VLR_DESC_TOTAL,0),1)) As VLR_DESC_TOTAL,
    SUM(ISNULL(IM.VLR_SUBSTITUICAO,0)) As VLR_SUBSTITUICAO,
    SUM(ISNULL(IM.VLR_IPI,0)) As VLR_IPI,
    ISNULL(IM.VLR_PMU,0) As VLR_PMU,
    SUM(ISNULL(IM.VLR_FCP,0)) As VLR_FCP,
    ISNULL(PE.QTA_EMBALAGEM,0) As QTA_EMBALAGEM,
    ISNULL(PE.VALOR_COMPRA,0) As VALOR_COMPRA,
    ISNULL(PE.VALOR_VENDA,0) As VALOR_VENDA,
    IM.COD_PRODUTO,
    IM.COD_LOJA,
    ROW_NUMBER() OVER (ORDER BY DTA_MOVIMENTACAO DESC)  
    FROM TB_ITENS_MOVIMENTACAO IM (NOLOCK)
    LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) On
    PE.COD_PRODUTO = IM.COD_PRODUTO And
    PE.COD_LOJA = IM.COD_LOJA
    LEFT OUTER JOIN TB_NOTA (NOLOCK) On 
    TB_NOTA.NRO_NOTA = IM.NRO_MOVIMENTACAO And 
    TB_NOTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO And 
    TB_NOTA.COD_LOJA = IM.COD_LOJA And 
    TB_NOTA.NRO_CNPJ = IM.NRO_CGCPF 
    LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) On  
    TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA  
    WHERE 
    IM.COD_LOJA IN (Select COD_LOJA FROM #TESTE (NOLOCK)) And 
    IM.FLG_MOVIMENTACAO = 'R' AND 
    IM.COD_PRODUTO IN (SELECT COD_PRODUTO FROM #TESTE (NOLOCK) WHERE (CPA01 + CPA02 + CPA03 + CPA04 + CPA05 + CPA06 + CPA07 + CPA08 + CPA09 + CPA10 + CPA11 + CPA12) > 0) 
    AND QTD_PEDIDO > 0 
"


            ' These appends close the WHERE of the #COMPRAS2 select with the same PERIODO and
            ' Q_FINAL bounds as the summary, so they must come before the GROUP BY text. That
            ' select takes R lines with QTD_PEDIDO > 0 from stores present in #TESTE, for products
            ' whose twelve CPA values sum above 0. The store and product tests are independent, so
            ' exact store/product pairs are matched only later, in the loop.
            If PERIODO <> String.Empty Then
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND "
                Else
                    sSQL &= " WHERE "
                End If

                sSQL &= " DTA_MOVIMENTACAO >= '" & PERIODO & "' " & vbCrLf
            End If

            If Q_FINAL <> String.Empty Then
                If sSQL.IndexOf("WHERE") >= 0 Then
                    sSQL &= " AND "
                Else
                    sSQL &= " WHERE "
                End If

                sSQL &= " DTA_MOVIMENTACAO <= '" & Q_FINAL & "' " & vbCrLf
            End If


            ' Every non-aggregated expression of the #COMPRAS2 select is repeated here verbatim;
            ' changing one without the other makes the query fail. Lines with the same note,
            ' manufacturer name, date, product, store and price values are merged, and their
            ' quantities and amounts are summed. ROUND(x,2,1) truncates while ROUND(x,1) rounds to
            ' one decimal: 12.3456 gives VLR_ITEM 12.34 and VLR_DESC_TOTAL 12.30.
            sSQL += "GROUP BY TB_NOTA.NRO_NOTA, 
 TB_FABRICANTE.DSC_FANTASIA, 
 IM.DTA_MOVIMENTACAO, 
 IM.COD_PRODUTO,
 IM.COD_LOJA,
 ISNULL(IM.QTD_EMBALAGEM,1),
 CONVERT(DECIMAL(12,2),ROUND(ISNULL(IM.VLR_ITEM,0),2,1)),
 ISNULL(IM.VLR_PMU,0),
 ISNULL(PE.QTA_EMBALAGEM,0),
 ISNULL(PE.VALOR_COMPRA,0),
 ISNULL(PE.VALOR_VENDA,0), 
 CONVERT(DECIMAL(12,2),ROUND(ISNULL(IM.VLR_DESC_TOTAL,0),1)) 
"
            ' Closes the "((SELECT" that opens the #COMPRAS2 insert.
            sSQL += "))" & vbCrLf
            ' Visits each #TESTE row by ORDEM from 1 to @MAX; ORDEM has no gaps, so every row is
            ' visited once.
            sSQL += " WHILE @ICOUNT <= @MAX" & vbCrLf
            sSQL += " BEGIN" & vbCrLf & vbCrLf
            ' Rows whose twelve receipt totals sum to 0 or less get no purchase lines, and a NULL
            ' sum also makes the IF false. Otherwise the five newest #COMPRAS2 lines for exactly
            ' that row's store and product are copied, with IDE_SEQFIS renumbered 1 to 5, newest
            ' first. Each scalar subquery returns a single value because ORDEM is unique.
            sSQL += "	IF ((SELECT CPA01 + CPA02 + CPA03 + CPA04 + CPA05 + CPA06 + CPA07 + CPA08 + CPA09 + CPA10 + CPA11 + CPA12 FROM #TESTE WHERE ORDEM = @ICOUNT)) > 0 " & vbCrLf &
                    "	BEGIN" & vbCrLf &
                    "	INSERT INTO #COMPRAS(
           NRO_NOTA, 
		   DSC_FANTASIA , 
		   QTD_PEDIDO , 
		   DTA_MOVIMENTACAO , 
		   QTD_EMBALAGEM,
		   VLR_ITEM,
		   VLR_LIQUIDO,
		   VLR_DESC_TOTAL,
		   VLR_SUBSTITUICAO,
		   VLR_IPI,
		   VLR_PMU,
           VLR_FCP,
		   QTA_EMBALAGEM,
		   VALOR_COMPRA,
		   VALOR_VENDA,
		   COD_PRODUTO,
		   COD_LOJA,
		   IDE_SEQFIS)" & vbCrLf &
                    "	((SELECT 
		   TOP 5 
		   NRO_NOTA, 
		   DSC_FANTASIA , 
		   QTD_PEDIDO , 
		   DTA_MOVIMENTACAO , 
		   QTD_EMBALAGEM,
		   VLR_ITEM,
		   VLR_LIQUIDO,
		   VLR_DESC_TOTAL,
		   VLR_SUBSTITUICAO,
		   VLR_IPI,
		   VLR_PMU,
           VLR_FCP,
		   QTA_EMBALAGEM,
		   VALOR_COMPRA,
		   VALOR_VENDA,
		   COD_PRODUTO,
		   COD_LOJA,
		   ROW_NUMBER() OVER (ORDER BY DTA_MOVIMENTACAO DESC)  
		   FROM #COMPRAS2 C (NOLOCK)
		   WHERE 
		   C.COD_LOJA = (SELECT COD_LOJA FROM #TESTE (NOLOCK) WHERE ORDEM = @ICOUNT) And 
		   C.COD_PRODUTO = (SELECT COD_PRODUTO FROM #TESTE (NOLOCK) WHERE ORDEM = @ICOUNT) ORDER BY DTA_MOVIMENTACAO DESC )) 
		 
	END
	

	SELECT @ICOUNT = @ICOUNT + 1
 END
"
            ' The caller receives two result sets in this order: first the #TESTE summary, then
            ' the #COMPRAS lines, which link back to it through COD_LOJA and COD_PRODUTO.
            sSQL += " SELECT * FROM #TESTE" & vbCrLf &
                    " SELECT * FROM #COMPRAS" & vbCrLf &
                    vbCrLf &
                    " DROP TABLE #COMPRAS" & vbCrLf &
                    " DROP TABLE #COMPRAS2" & vbCrLf &
                    " DROP TABLE #TESTE" & vbCrLf
        Catch ex As Exception
            ' Any failure while building the text, such as a DTA_FATURAMENTO that CDate cannot
            ' convert, is rethrown with an "Erro Historico" prefix before the original message.
            Throw New Exception("Erro Historico" & vbCrLf & ex.Message)
        End Try
        ' sSQL is assigned only inside Try, and the Catch always throws, so any value returned
        ' here is the complete batch.
        Return sSQL
    End Function

#End Region

End Class
