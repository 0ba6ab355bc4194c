' Builds a per-store sales report for the currently selected client and writes it to a report
' file. RelLojas asks for a date range, then runs two grouped queries with the same filters and
' parameters: one for sales with status 'A' and one for status 'D'. It subtracts each store's 'D'
' total from its 'A' total. Header lines, one line per store and a grand total are built up in one
' string and written in a single call before the stream is closed.
Imports System.Data.SqlClient
Imports Auxiliares.Publicas
Imports ClassPrint
Imports System.IO
Imports Conexao.GenericCommand
Imports Auxiliares
Imports ADOSeven = Conexao.ADOSeven.GenericSql


Partial Public Module Publicas

#Region " Relatorio Lojas "
    ''' <summary>
    ''' Returns True only when the status 'A' query succeeds and yields at least one store; the
    ''' stream passed in is closed in every outcome, so the caller cannot reuse it.
    ''' </summary>
    Public Function RelLojas(ByVal fs As FileStream, ByVal sfile As String)
        Dim nx As Integer = Nothing
        Dim comm As New ADOSeven
        Dim nTotVendas As Decimal = Nothing
        Dim nTotGeralVendas As Decimal = Nothing
        Dim oData As New Auxiliares.Data
        Dim oComm As New Conexao.GenericCommand
        Dim oSTR As New SStrings
        Dim oAuxiliar As New Auxiliar
        Dim datAbertos As New DataTable
        Dim datCanceladas As New DataTable
        Dim sW As String = ""
        Dim sRel As String = ""
        Dim sx As String = ""
        Dim rF As New Formsl004
        Dim rFDat As New Formdat001

        Try
            ' These shared module-level accumulators are zeroed at the start of each run.
            dAux1 = 0
            dAux2 = 0
            dAux3 = 0
            dAux4 = 0
            dAux5 = 0
            dAux6 = 0
            daux7 = 0
            daux8 = 0

            rFDat.bRel = True
            rFDat.ShowDialog()

            ' Dates from the dialog are converted by CToS; an empty result leaves that bound out
            ' of both the SQL text and the parameter list.
            rFDat.sDtInicio = oData.CToS(rFDat.sDtInicio)
            rFDat.sDtFinal = oData.CToS(rFDat.sDtFinal)

            sW = ComandoTxt.Loja
            If Not rFDat.sDtInicio = "" Then
                sW &= "AND (TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO >= @sDataInicio) "
            End If
            If Not rFDat.sDtFinal = "" Then
                sW &= "AND (TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO <= @sDataFim) "
            End If

            ' Both queries share the filter text built so far and differ only in the status
            ' tested, so sx must be taken before sW is extended.
            sx = sW & " AND TB_VENDAS.STS_VENDA = 'D' GROUP BY TB_PAGAMENTOS.COD_LOJA "

            sW &= " AND TB_VENDAS.STS_VENDA = 'A' GROUP BY TB_PAGAMENTOS.COD_LOJA "

            oComm.Connection = GenericConnection
            oComm.Parameters.Clear()
            oComm.Parameters.AddWithValue("@codCliente", oCliDataRow("cod_cliente"))

            If Not rFDat.sDtInicio = "" Then
                ' Times are appended so the range covers whole days, and the final date includes
                ' everything up to 23:59:59.
                oComm.Parameters.AddWithValue("@sDataInicio", rFDat.sDtInicio & " 00:00:00")
            End If
            If Not rFDat.sDtFinal = "" Then
                oComm.Parameters.AddWithValue("@sDataFim", rFDat.sDtFinal & " 23:59:59")
            End If

            oComm.CommandText = sx
            ' The result of this read is not checked; if it fails, datCanceladas stays empty and
            ' every store shows its raw 'A' total.
            comm.GenericReadSql(datCanceladas, oComm, "Lojas", Nothing, True)
            ' The same command and parameters are reused; only the query text changes.
            oComm.CommandText = sW


            If comm.GenericReadSql(datAbertos, oComm, "Lojas", Nothing, True) Then

                If datAbertos.Rows.Count > 0 Then

                    ' Lines prefixed with CAB= make up the report header.
                    sRel = "CAB=" & objSTR.PadR("Sistema Kuiper", 42, " ") & "DATA DA GERAÇÃO: " & oData.DToC(Date.Now) & vbNewLine
                    sRel &= "CAB=" & objSTR.PadR("RELATÓRIO CLIENTE POR LOJA", 50, " ") & vbNewLine
                    sRel &= "CAB=" & objSTR.Replicate("_", 78) & vbNewLine
                    sRel &= "CAB=" & objSTR.PadC(oCliDataRow("nome_fantasia").ToString, 70, " ") & vbNewLine
                    sRel &= "CAB=" & objSTR.Replicate("_", 78) & vbNewLine
                    sRel &= "CAB=" & objSTR.PadR("CÓDIGO DA LOJA", 50, " ") & _
                        objSTR.PadL("TOTAL COMPRA", 20, " ") & vbNewLine

                    AbreArqRPF(sfile, fs)

                    For nx = 0 To datAbertos.Rows.Count - 1
                        nTotVendas = 0
                        Dim bCancelada As Boolean = False
                        If datCanceladas.Rows.Count > 0 Then
                            For k As Integer = 0 To datCanceladas.Rows.Count - 1
                                ' Store codes are compared as strings. For example, an 'A' total
                                ' of 500 and a 'D' total of 120 for the same store give 380; a
                                ' store with no 'D' row keeps its 'A' value through bCancelada.
                                If datCanceladas.Rows(k)("cod_loja").ToString() = datAbertos.Rows(nx)("COD_LOJA").ToString() Then
                                    nTotVendas = datAbertos.Rows(nx)("VALOR") - datCanceladas.Rows(k)("VALOR")
                                    bCancelada = True
                                End If
                            Next
                        End If
                        If Not bCancelada Then nTotVendas = datAbertos.Rows(nx)("VALOR")
                        sRel &= objSTR.PadR(datAbertos.Rows(nx)("COD_LOJA").ToString, 50, " ") & _
                            objSTR.PadL(nTotVendas.ToString & vbNewLine, 20, " ")

                        nTotGeralVendas = (nTotGeralVendas + nTotVendas) & vbNewLine
                    Next nx

                    sRel &= objSTR.PadR("TOTAL GERAL:", 48, " ") & _
                            objSTR.PadL(oAuxiliar.FormatDec(nTotGeralVendas.ToString, 2, True), 20, " ")

                    ' The whole report text is written in one call after the loop.
                    osFile.AddText(fs, sRel)

                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ' Any error is shown to the user and reported to the caller as False.
            MessageBox.Show(ex.Message, "Erro RelLojas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            If Not fs Is Nothing Then
                fs.Flush()
                fs.Close()
                fs.Dispose()
            End If
        End Try

    End Function
#End Region


End Module
