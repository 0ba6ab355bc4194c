' Builds a 40-column ticket listing what each consumer of the current customer owes, using the
' shared PRA102 query. TKTDBCLI loads the shared oSqlCMD with the customer from oCliDataRow and
' narrows it by the selected dependent row and the dateDe/dateAte range. It then reads the rows
' into a DataTable, sums them per consumer into the shared sBuffer, writes that to fs in one call
' and passes the file to SReport.EnvImp. oCliDataRow, oLoja and drEmpresa must already hold the
' customer, store and company rows, because the query and the heading read them.
Imports System.IO
Imports Auxiliares.Publicas

Partial Public Module Publicas

    ''' <summary>
    ''' TKTDBCLI, the customer's debts on a 40-column ticket: one line per consumer with what is
    ''' owed, the billable payments of its sales less those of its returns (the rows of the PRA102
    ''' query, under the same filters), then the total. The file is shown and printed through
    ''' SReport like the other reports; with no rows nothing is written.
    ''' </summary>
    Private Sub TKTDBCLI(ByVal fs As FileStream, ByVal sFile As String, ByVal oRetorno As String, ByVal vendaDataGridView As DataGridView, ByRef oTela As IWin32Window)
        Dim oDebitos As New DataTable
        Dim dTotal As Decimal = 0
        Dim sPeriodo As String = String.Empty

        Try
            oSqlCMD.CommandText = ComandoTxt.Monta_String("PRA102")
            oSqlCMD.Connection = Conexao.GenericCommand.GenericConnection
            ' oSqlCMD is shared with the other reports, so its parameters are cleared first;
            ' otherwise values left from an earlier query would still be attached.
            oSqlCMD.Parameters.Clear()
            oSqlCMD.Parameters.AddWithValue("@codCliente", oCliDataRow("COD_CLIENTE"))
            oSqlCMD.Parameters.AddWithValue("@stsVenda1", "A")
            oSqlCMD.Parameters.AddWithValue("@stsVenda2", "D")
            oSqlCMD.Parameters.AddWithValue("@flagFaturavel", "S")
            ' The most specific selection wins. A dependent's dependent keeps only that consumer.
            ' A dependent keeps itself plus the consumers that TB_CONSUMIDOR_SEC links to it under
            ' this customer. With neither set, every consumer of the customer is read.
            If oDepDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.CommandText &= "AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR) "
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", oDepDepDataRow("COD_CONSUMIDOR"))
            ElseIf oDepDataRow IsNot Nothing AndAlso GetValueDBNull(oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.CommandText &= "AND (TB_DADOS_VENDAS.Cod_CONSUMIDOR=@CODCONSUMIDOR OR TB_DADOS_VENDAS.Cod_CONSUMIDOR in (select COD_CONSUMIDOR from TB_CONSUMIDOR_SEC where cod_cliente = @CODCLIENTE and COD_CONSUMIDOR_relac = @CODCONSUMIDOR)) "
                oSqlCMD.Parameters.AddWithValue("@codConsumidor", oDepDataRow("COD_CONSUMIDOR"))
            End If
            ' A bound equal to Nothing (the default Date) adds no filter. The start is taken from
            ' 00:00:00 and the end up to 23:59:59, so both whole days count. With only dateAte,
            ' sPeriodo is "Até " plus the date. With only dateDe, it is the date plus a space that
            ' the heading's Trim removes.
            If dateDe <> Nothing Then
                oSqlCMD.CommandText &= "AND (TB_VENDAS.DTA_HRA_VENDA >= @sDataInicio) "
                oSqlCMD.Parameters.AddWithValue("@sDataInicio", oData.DToS(dateDe) & " 00:00:00")
                sPeriodo = oData.DToC(dateDe) & " "
            End If
            If dateAte <> Nothing Then
                oSqlCMD.CommandText &= "AND (TB_VENDAS.DTA_HRA_VENDA <= @sDataFim) "
                oSqlCMD.Parameters.AddWithValue("@sDataFim", oData.DToS(dateAte) & " 23:59:59")
                sPeriodo &= "Até " & oData.DToC(dateAte)
            End If

            ' A failed read and an empty result both show the same notice and leave before the
            ' file is opened, so nothing is written.
            If Not oAdoSeven.GenericReadSql(oDebitos, oSqlCMD, "TKTDBCLI") OrElse oDebitos.Rows.Count = 0 Then
                MessageBox.Show(oTela, "Não Existe Dados Para Essa Seleção", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Not AbreArqRPF(sFile, fs) Then
                MessageBox.Show(oTela, "Problemas na Abertura do Arquivo para Geração do Relatório", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Each heading line carries the "CAB=" mark and is padded to 40 columns. The fourth
            ' line shows "Posição" with the period when either date was given, and otherwise
            ' "Geração:" with the billing date from drEmpresa.
            sBuffer = "CAB=" & objSTR.PadR(If(oLoja.sFantasia, String.Empty), 40) & vbNewLine &
                      "CAB=" & objSTR.PadR("TKTDBCLI-Débitos dos Clientes", 40) & vbNewLine &
                      "CAB=" & objSTR.PadR(oCliDataRow("NOME_FANTASIA").ToString, 40) & vbNewLine &
                      "CAB=" & objSTR.PadR(If(sPeriodo = String.Empty, "Geração: " & oData.DToC(drEmpresa("DTA_FATURAMENTO")), "Posição " & sPeriodo.Trim), 40) & vbNewLine &
                      "CAB=" & objSTR.Replicate("-", 40) & vbNewLine &
                      "CAB=" & objSTR.PadR("Consumidor", 28) & objSTR.PadL("A Pagar", 12) & vbNewLine

            ' The key joins the dependent code and the consumer name and is also printed as the
            ' line's label in the first 28 columns. Sorting is by that text, so a code of 10 comes
            ' before a code of 2.
            For Each oConsumidor In oDebitos.Rows.Cast(Of DataRow).GroupBy(Function(r) r("COD_DEPENDENTE").ToString & " " & r("NOME_CONSUMIDOR").ToString).OrderBy(Function(g) g.Key)
                Dim dDebito As Decimal = 0
                For Each oLinha As DataRow In oConsumidor
                    ' A row whose sale or return status is D subtracts its payment, and any other
                    ' row adds it; a NULL payment counts as 0. For example, rows of 100.00 and
                    ' 30.00, with the 30.00 row marked D, give 70.00.
                    If oLinha("STS_VENDA").ToString.ToUpper = "D" OrElse oLinha("STS_DEVOLUCAO").ToString.ToUpper = "D" Then
                        dDebito -= CDec(GetValueDBNull(oLinha("VLR_PAGAMENTO"), 0))
                    Else
                        dDebito += CDec(GetValueDBNull(oLinha("VLR_PAGAMENTO"), 0))
                    End If
                Next
                dTotal += dDebito
                sBuffer &= objSTR.PadR(oConsumidor.Key, 28) & objSTR.PadL(Format(dDebito, "###,##0.00"), 12) & vbNewLine
            Next
            sBuffer &= objSTR.Replicate("-", 40) & vbNewLine &
                       objSTR.PadR("Total:", 28) & objSTR.PadL(Format(dTotal, "###,##0.00"), 12) & vbNewLine

            ' The stream is closed before EnvImp so that the report reads a finished file.
            osFile.AddText(fs, sBuffer)
            fs.Close()
            Auxiliares.SReport.EnvImp("Relatório Gerado", "TKTDBCLI", sFile, oTela, sCodLoja)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro TKTDBCLI", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
