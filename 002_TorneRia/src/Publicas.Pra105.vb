' Builds the "Quitações Anteriores" text report for the client in oCliDataRow, writes it to a file
' and hands that file to SReport.EnvImp. Pra105 fills the shared command oSqlCMD with the SQL from
' MontaStringSQL and with client, status and date parameters, then reads the result into the
' shared table oTable. It opens the file through AbreArqRPF and writes four header lines prefixed
' with "CAB=". Body lines build up in the shared sBuffer: for each title not generated from
' another title, it walks the chain of titles generated from it and prints sale, title and summary
' lines. It relies on module state such as dAux1 to daux8, sLinha1 to sLinha3, sFile and
' ttRelatorio, which it resets or overwrites at the start.
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Drawing.Printing.PrinterSettings
Imports System.Drawing.Printing

Partial Public Module Publicas


    ''' <summary>
    ''' oRetorno becomes the sort order of report entry iCount, and vendaDataGridView and oTela are
    ''' passed on to MontaStringSQL. fs is the report stream, which the Finally block closes on
    ''' every path, including after an error.
    ''' </summary>
    Private Sub Pra105(ByVal oRetorno As String, ByVal iCount As Integer, ByVal iCount2 As Integer, ByVal dtDiasAtraso As TimeSpan, ByVal vendaDataGridView As DataGridView,
                       ByVal fs As FileStream, ByRef oTela As IWin32Window)

        Dim drs() As DataRow
        Dim kCount As Integer
        Dim oTitulo As New SFuncoes
        Dim sColunas As String = New String(String.Empty.ToCharArray)
        ' Period text for the header, built from dateDe and dateAte below.
        Dim sDe As String = New String(String.Empty.ToCharArray)
        Dim m, n, p As Integer
        Dim drsGeral() As DataRow
        ' Holds "title-date;" keys for titles already printed, and IndexOf on it decides whether a
        ' title or summary line is still due.
        Dim sLista As String = New String(String.Empty.ToCharArray)
        ' Holds the rows of the chain of titles generated from one root title and is rebuilt for
        ' each root.
        Dim oTableAux As New DataTable

        Try


            ' These accumulators are module-level, so they are zeroed here before this report uses
            ' them.
            dAux1 = 0
            dAux2 = 0
            dAux3 = 0
            dAux4 = 0
            dAux5 = 0
            dAux6 = 0
            daux7 = 0
            daux8 = 0
            oData.CultureChange("A"c)
            sNroVda = String.Empty
            ' Stored before MontaStringSQL runs, and the same sOrdem is read again below to choose
            ' how the root rows are sorted.
            ttRelatorio(iCount).sOrdem = oRetorno
            MontaStringSQL(iCount, sSQL, vendaDataGridView, oTela)
            oSqlCMD.Parameters.Clear()
            oTable.Clear()
            oSqlCMD.Connection = GenericCommand.GenericConnection
            oSqlCMD.CommandText = sSQL
            oSqlCMD.Parameters.Clear()
            oSqlCMD.Parameters.AddWithValue("@CODRELACIONADO", oCliDataRow("COD_CLIENTE"))
            oSqlCMD.Parameters.AddWithValue("@status1", "Q")
            oSqlCMD.Parameters.AddWithValue("@status2", "T")

            ' A Date compared with Nothing is compared with its default value, so an unset start
            ' date adds no @sDataInicio parameter; a set one starts at 00:00:00 of that day, and
            ' the end date runs to 23:59:59.
            If dateDe <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataInicio", oData.DToS(dateDe) & " 00:00:00")
                sDe += oData.DToC(dateDe)
            End If

            ' For example, with only an end date sDe becomes "__/__/____ ate " plus that date, and
            ' with neither date it becomes " Ate __/__/____".
            If dateAte <> Nothing Then
                oSqlCMD.Parameters.AddWithValue("@sDataFim", oData.DToS(dateAte) & " 23:59:59")
                If sDe = String.Empty Then
                    sDe += "__/__/____"
                End If


                sDe = sDe & " ate " & oData.DToC(dateAte)
            Else
                If sDe = String.Empty Then
                    sDe += " Ate __/__/____"
                End If

            End If


            ' When the read returns False or the file cannot be opened, nothing is written, and fs
            ' is still closed in Finally.
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "PRA105", Nothing, True) Then
                If AbreArqRPF(sFile, fs) = True Then
                    If oLoja.sFantasia IsNot Nothing Then
                        If sDe = String.Empty Then
                            sDe = "__/__/__ ate " & oData.DToC(drEmpresa("DTA_FATURAMENTO"))
                        End If
                        ' The widths 20 + 36 + 48 add up to the 104 characters of the underline in
                        ' sReplicate.
                        sLinha1 = objSTR.PadR(oLoja.sFantasia, 20, " "c) & objSTR.Space(36) & objSTR.PadL("Posição de: " & sDe, 48, " "c)
                        sLinha2 = oLoja.sPriTitle & " - PRA105 - Quitações Anteriores" & objSTR.Space(45) & "Geração : " & Date.Now
                        sReplicate = objSTR.Replicate("_", 104)
                    Else
                        ' Without a store fantasy name, a fixed system name and the company
                        ' billing date stand in for the store header.
                        sLinha1 = objSTR.PadR("Sistema Kuiper", 20, " "c) & objSTR.Space(36) & objSTR.PadL("Posição de: " & oData.DToC(drEmpresa("DTA_FATURAMENTO")), 48, " "c)
                        sLinha2 = "PRA105 - Quitações Anteriores" & objSTR.Space(45) & "Geração : " & Date.Now
                        sReplicate = objSTR.Replicate("_", 104)
                    End If

                    sLinha3 =
                        "Cod.Loja Data       Orçamento/Título     Usuário    Valor   Acrésc%     Total   Desc$  Desc%    Líquido"


                    ' Each header line carries the "CAB=" prefix, which body lines never have.
                    sBuffer = "CAB=" & sLinha1 & vbNewLine & "CAB=" & sLinha2 & vbNewLine & "CAB=" & sReplicate &
                              vbNewLine & "CAB=" & sLinha3 & vbNewLine

                    osFile.AddText(fs, sBuffer)
                    ' sBuffer is emptied once the header is written, so at the end it holds only
                    ' body lines and shows whether any data was printed.
                    sBuffer = String.Empty
                    sNroVda = String.Empty
                    sCodProd = String.Empty

                    ' UCase makes "data", "Data" and "DATA" all sort by title date, and any other
                    ' order sorts by NRO_TIT.
                    If UCase(ttRelatorio(iCount).sOrdem) = "DATA" Then
                        ' Root rows are those with an empty NRO_TITULO_GERADO, that is, titles not
                        ' generated from another title.
                        drs = oTable.Select("NRO_TITULO_GERADO = ''", "DTA_TITULO_FINANCEIRO")
                    Else
                        drs = oTable.Select("NRO_TITULO_GERADO = ''", "NRO_TIT")
                    End If
                    sLista = String.Empty
                    For x = 0 To drs.Count - 1
                        With drs(x)
                            ' Only root rows tied to a sale get a sale line here, and root rows
                            ' without a sale get only their summary line below.
                            If .Item("NRO_VENDA").ToString <> String.Empty Then
                                If sLista.IndexOf(.Item("NRO_TITULO_FINANCEIRO") & "-" & oData.DToS(.Item("DTA_TITULO_FINANCEIRO")) & ";") < 0 Then
                                    kCount += 1
                                End If
                                oMsg.Refresh()
                                ' Gross is net plus discount, and the discount percent is taken
                                ' over the gross: VLR_LIQUIDO 90 and VLR_DESCONTO 10 give 100,00
                                ' gross, 10,00 discount, 10,00 percent and 90,00 net.
                                dAux1 = .Item("VLR_LIQUIDO") + .Item("VLR_DESCONTO")
                                dAux2 = 0.0
                                dAux3 = .Item("VLR_DESCONTO")
                                dAux4 = 0.0
                                If dAux3 > 0 Then
                                    If dAux1 > 0 OrElse dAux2 > 0 Then
                                        dAux4 = (dAux3 * 100) / (dAux1 + dAux2)
                                    End If
                                End If
                                If dAux2 > 0 AndAlso dAux1 > 0 Then
                                    dAux2 = (dAux2 * 100) / dAux1
                                End If
                                ' The column widths 7+1+10+1+23+5+10+1+8+1+9+1+7+1+6+1+10 give a
                                ' 102-character body line under the column titles of sLinha3.
                                sBuffer &= objSTR.PadR(.Item("COD_LOJA").ToString, 7, " "c) & " " &
                                           objSTR.PadL(.Item("DTA_HRA_VENDA"), 10, " "c) & objSTR.Space(1) &
                                           objSTR.PadR(.Item("NRO_VENDA") & "=>" & .Item("NRO_TITULO_FINANCEIRO"), 23, " "c) &
                                           objSTR.PadL(oTitulo.RetornaUser(.Item("COD_VENDEDOR").ToString), 5, " "c) &
                                           objSTR.PadL(Format(dAux1, "###,##0.00"), 10, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux2, "##,##0.00"), 8, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux1, "##,##0.00"), 9, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux3, "##,##0.00"), 7, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux4, "##,##0.00"), 6, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux1 - dAux3, "##,##0.00"), 10, " "c) & vbNewLine
                            End If

                        End With
                        drsGeral = Nothing
                        ' The new table gets the same column names and types as oTable, so
                        ' ImportRow carries every field of the imported rows across.
                        oTableAux = New DataTable

                        For k = 0 To oTable.Columns.Count - 1
                            oTableAux.Columns.Add(oTable.Columns(k).ColumnName, oTable.Columns(k).DataType)
                        Next

                        ' This is the first level of the chain: rows whose NRO_TITULO_GERADO
                        ' equals the root's title, that is, titles generated from it.
                        drsGeral = oTable.Select("NRO_TITULO_GERADO = '" & drs(x)("NRO_TITULO_FINANCEIRO") & "'", "NRO_TIT")
                        For k = 0 To drsGeral.Count - 1
                            oTableAux.ImportRow(drsGeral(k))
                        Next
                        m = 0
                        ' The walk goes breadth first. Each collected title pulls in the titles
                        ' generated from it, and a title already in oTableAux is never imported
                        ' twice, so a loop of titles cannot grow the table without end. The walk
                        ' stops once every collected row has been visited.
                        Do While (m <= oTableAux.Rows.Count - 1)
                            drsGeral = Nothing
                            drsGeral = oTable.Select("NRO_TITULO_GERADO = '" & oTableAux.Rows(m)("NRO_TITULO_FINANCEIRO") & "'", "NRO_TIT")
                            For n = 0 To drsGeral.Count - 1
                                ' p counts rows already collected with the same title number, and
                                ' a row is imported only when that count is 0.
                                p = 0
                                ' Valida se não tem algo no destino
                                p = oTableAux.Select("NRO_TITULO_FINANCEIRO = '" & drsGeral(n)("NRO_TITULO_FINANCEIRO") & "'", "NRO_TIT").Count
                                If p = 0 Then
                                    oTableAux.ImportRow(drsGeral(n))
                                End If
                            Next
                            ' For example, if root R generates A and B and A generates C: at m=0 C
                            ' is added to give [A,B,C]; at m=1 B has no children but 1 < 2, so the
                            ' walk goes on; at m=2 C has no children and 2 >= 2, so the loop
                            ' exits.
                            If drsGeral.Count = 0 AndAlso m >= oTableAux.Rows.Count - 1 Then
                                Exit Do
                            End If
                            m += 1
                        Loop


                        ' An empty filter returns every collected row, ordered by NRO_TIT and then
                        ' NRO_VENDA.
                        drsGeral = oTableAux.Select("", "NRO_TIT, NRO_VENDA")

                        For k = 0 To drsGeral.Count - 1
                            With drsGeral(k)
                                If .Item("NRO_VENDA").ToString <> String.Empty Then
                                    ' The root itself is skipped. A sale row from another title in
                                    ' the chain gets a payment line keyed in sLista, so that title
                                    ' and date are not printed again for a later root.
                                    If drs(x).Item("NRO_TITULO_FINANCEIRO") <> .Item("NRO_TITULO_FINANCEIRO") Then
                                        If sLista.IndexOf(.Item("NRO_TITULO_FINANCEIRO") & "-" & oData.DToS(.Item("DTA_TITULO_FINANCEIRO")) & ";") < 0 Then

                                            sLista &= .Item("NRO_TITULO_FINANCEIRO") & "-" & oData.DToS(.Item("DTA_TITULO_FINANCEIRO")) & ";"

                                            ' This line uses the payment fields VLR_PAGAMENTO and
                                            ' VALOR_DESCONTO, not the sale's net and discount.
                                            dAux1 = .Item("VLR_PAGAMENTO") + .Item("VALOR_DESCONTO")
                                            dAux2 = 0.0
                                            dAux3 = .Item("VALOR_DESCONTO")
                                            dAux4 = 0.0
                                            If dAux3 > 0 Then
                                                If dAux1 > 0 OrElse dAux2 > 0 Then
                                                    dAux4 = (dAux3 * 100) / (dAux1 + dAux2)
                                                End If
                                            End If
                                            If dAux2 > 0 AndAlso dAux1 > 0 Then
                                                Dim TMPdAux10 As Decimal = dAux2
                                                dAux2 = (dAux2 * 100) / dAux1
                                                dAux1 = TMPdAux10
                                            End If
                                            sBuffer &= objSTR.PadR(.Item("COD_LOJA").ToString, 7, " "c) & " " &
                                                       objSTR.PadL(.Item("DTA_TITULO_FINANCEIRO"), 10, " "c) & objSTR.Space(1) &
                                                       objSTR.PadR(
                                                           .Item("NRO_TITULO_FINANCEIRO") & " => " & .Item("NRO_TITULO_GERADO"), 23, " "c) &
                                                       objSTR.PadL(oTitulo.RetornaUser(.Item("COD_VENDEDOR").ToString), 5, " "c) &
                                                       objSTR.PadL(Format(dAux1, "###,##0.00"), 10, " "c) & objSTR.Space(1) &
                                                       objSTR.PadL(Format(dAux2, "##,##0.00"), 8, " "c) & objSTR.Space(1) &
                                                       objSTR.PadL(Format(dAux1, "##,##0.00"), 9, " "c) & objSTR.Space(1) &
                                                       objSTR.PadL(Format(dAux3, "##,##0.00"), 7, " "c) & objSTR.Space(1) &
                                                       objSTR.PadL(Format(dAux4, "##,##0.00"), 6, " "c) & objSTR.Space(1) &
                                                       objSTR.PadL(Format(dAux1 - dAux3, "##,##0.00"), 10, " "c) & vbNewLine
                                        End If
                                    End If
                                End If
                                ' Every collected row also gets a line of its own, after any
                                ' payment line above. A sale row shows the sale date and
                                ' "sale=>title" with its net value, and a row without a sale shows
                                ' the title date and "title=>generated title" with its payment
                                ' value.
                                If .Item("NRO_VENDA").ToString = String.Empty Then
                                    dAux1 = .Item("VLR_PAGAMENTO") + .Item("VALOR_DESCONTO")
                                    dAux2 = 0
                                    dAux3 = .Item("VALOR_DESCONTO")
                                    dAux4 = 0.0
                                Else
                                    dAux1 = .Item("VLR_LIQUIDO") + .Item("VLR_DESCONTO")
                                    dAux2 = 0
                                    dAux3 = .Item("VLR_DESCONTO")
                                    dAux4 = 0.0
                                End If
                                If dAux3 > 0 Then
                                    If dAux1 > 0 OrElse dAux2 > 0 Then
                                        dAux4 = (dAux3 * 100) / (dAux1 + dAux2)
                                    End If
                                End If
                                If dAux2 > 0 AndAlso dAux1 > 0 Then
                                    Dim TMPdAux10 As Decimal = dAux2
                                    dAux2 = (dAux2 * 100) / dAux1
                                    dAux1 = TMPdAux10
                                End If
                                sBuffer &= objSTR.PadR(.Item("COD_LOJA").ToString, 7, " "c) & " "
                                If .Item("NRO_VENDA").ToString <> String.Empty Then
                                    sBuffer &= objSTR.PadL(.Item("DTA_HRA_VENDA"), 10, " "c) & objSTR.Space(1) & objSTR.PadR(.Item("NRO_VENDA") &
                                                                                                                             "=>" & .Item("NRO_TITULO_FINANCEIRO"), 23, " "c)
                                Else
                                    sBuffer &= objSTR.PadL(.Item("DTA_TITULO_FINANCEIRO"), 10, " "c) & objSTR.Space(1) & objSTR.PadR(.Item("NRO_TITULO_FINANCEIRO") &
                                                                                                                             "=>" & .Item("NRO_TITULO_GERADO"), 23, " "c)
                                End If

                                sBuffer &= objSTR.PadL(oTitulo.RetornaUser(.Item("COD_VENDEDOR").ToString), 5, " "c) &
                                           objSTR.PadL(Format(dAux1, "###,##0.00"), 10, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux2, "##,##0.00"), 8, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux1, "##,##0.00"), 9, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux3, "##,##0.00"), 7, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux4, "##,##0.00"), 6, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux1 - dAux3, "##,##0.00"), 10, " "c) & vbNewLine
                            End With
                        Next
                        With drs(x)
                            ' DTA_TIT is compared as text with DToS of the title date, so the
                            ' column has to hold that same text form for rows to match.
                            drsGeral = oTable.Select("NRO_TITULO_FINANCEIRO = '" & .Item("NRO_TITULO_FINANCEIRO") &
                                                     "' AND DTA_TIT = '" & oData.DToS(.Item("DTA_TITULO_FINANCEIRO")) & "'", "NRO_TIT")
                            ' The title summary line is written once per title number and date.
                            ' kCount counts the rows stored for that title and date that have
                            ' already been passed, so the line follows the last of them.
                            kCount = drsGeral.Count(Function(r) Array.IndexOf(drs, r) <= x)
                            If kCount = drsGeral.Length AndAlso sLista.IndexOf(.Item("NRO_TITULO_FINANCEIRO") & "-" & oData.DToS(.Item("DTA_TITULO_FINANCEIRO")) & ";") < 0 Then
                                ' The summary line uses the root row's payment and discount and is
                                ' labelled with the title number and "=> Titulo".
                                kCount = 0
                                sLista &= .Item("NRO_TITULO_FINANCEIRO") & "-" & oData.DToS(.Item("DTA_TITULO_FINANCEIRO")) & ";"

                                dAux1 = .Item("VLR_PAGAMENTO") + .Item("VALOR_DESCONTO")
                                dAux2 = 0.0
                                dAux3 = .Item("VALOR_DESCONTO")
                                dAux4 = 0.0
                                If dAux3 > 0 Then
                                    If dAux1 > 0 OrElse dAux2 > 0 Then
                                        dAux4 = (dAux3 * 100) / (dAux1 + dAux2)
                                    End If
                                End If
                                If dAux2 > 0 AndAlso dAux1 > 0 Then
                                    dAux2 = (dAux2 * 100) / dAux1
                                End If
                                sBuffer &= objSTR.PadR(.Item("COD_LOJA").ToString, 7, " "c) & " " &
                                           objSTR.PadL(.Item("DTA_TITULO_FINANCEIRO"), 10, " "c) & objSTR.Space(1) &
                                           objSTR.PadR(.Item("NRO_TITULO_FINANCEIRO") & " => Titulo", 23, " "c) &
                                           objSTR.PadL(oTitulo.RetornaUser(.Item("COD_VENDEDOR").ToString), 5, " "c) &
                                           objSTR.PadL(Format(dAux1, "###,##0.00"), 10, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux2, "##,##0.00"), 8, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux1, "##,##0.00"), 9, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux3, "##,##0.00"), 7, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux4, "##,##0.00"), 6, " "c) & objSTR.Space(1) &
                                           objSTR.PadL(Format(dAux1 - dAux3, "##,##0.00"), 10, " "c) & vbNewLine
                            End If
                        End With
                    Next
                    ' The whole body is written in one call after all roots are processed, and the
                    ' stream is then closed and disposed.
                    osFile.AddText(fs, sBuffer)
                    fs.Flush()
                    fs.Close()
                    fs.Dispose()
                    ' When no body line was built, the file holding only the header is not sent
                    ' on, and the user is told there is no data.
                    If sBuffer <> String.Empty Then
                        SReport.EnvImp("Relatório Gerado", ttRelatorio(iCount).sCodigo, sFile, oTela, sCodLoja)
                    Else
                        MessageBox.Show("Não Existem Dados Para Esta Seleção !", "Atenção", MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so the caller gets no sign that the
            ' report failed.
            MessageBox.Show(ex.Message, "Erro Pra105", MessageBoxButtons.OK, MessageBoxIcon.Error)


        Finally
            ' Closing a FileStream that was already disposed above has no effect, so this only
            ' matters when an exception left the stream open.
            If Not fs Is Nothing Then
                fs.Close()
            End If


        End Try
    End Sub

End Module
