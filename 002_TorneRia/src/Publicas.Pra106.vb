' Customer and observation updates, a settlement check for a receivable title, and the PRA106
' itemized report of settled sales all run through module-level objects: the shared command
' oSqlCMD, the executor oAdoSeven, the decimal accumulators and string buffers.
' VerificaTituloQuitado and Pra106 both overwrite oSqlCMD, so Pra106 resets its text, connection
' and parameters before each query it issues. Pra106 builds the whole report in sBuffer, writes it
' once to the file opened on sFile, and hands that file to SReport.EnvImp. AlimentaArquivoElletec
' writes the marked grid sales and a customer code into an INI file.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Auxiliares.Publicas
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Conexao
Imports ZenreRa
Imports Almevik.ProPublicas

Partial Public Module Publicas

    ''' <summary>
    ''' Runs the Atualiza_Cliente command on the caller's connection cn and returns whatever success
    ''' flag GenericExecSqlNonQuery reports.
    ''' </summary>
    Public Function UpdateCli(ByVal codCliente As String,
                               ByVal nome As String,
                               ByVal endereco As String,
                               ByVal cidade As String,
                               ByVal cep As String,
                               ByVal telefone As String,
                               ByVal nroDocumento As String,
                               ByVal tpDoc As String,
                               ByVal uf As String,
                               ByVal cpf As String,
                               ByVal ddd As String, ByVal nroImovel As String,
                               ByVal cn As Object
                                ) As Boolean
        Dim oAdoSeven As New ADOSeven.GenericSql
        Dim oTb As New DataTable
        Dim oSqlCmd As New GenericCommand

        oSqlCmd.Connection = cn
        oSqlCmd.CommandText = ComandoTxt.Atualiza_Cliente()

        With oSqlCmd.Parameters
            .AddWithValue("@COD_CLIENTE", codCliente)
            ' Each value goes through GetValueNothing with a fallback: the store's fantasy name
            ' for the name, 1 for the document type, and DBNull for the remaining columns. The
            ' customer code has no fallback.
            .AddWithValue("@NOME_FANTASIA", GetValueNothing(nome, oLoja.sFantasia))
            .AddWithValue("@NOME_LOGRADOURO", GetValueNothing(endereco, DBNull.Value))
            .AddWithValue("@MUNICIPIO", GetValueNothing(cidade, DBNull.Value))
            .AddWithValue("@NRO_CEP", GetValueNothing(cep, DBNull.Value))
            .AddWithValue("@NRO_FONE", GetValueNothing(telefone, DBNull.Value))
            .AddWithValue("@NRO_DOCUMENTO", GetValueNothing(nroDocumento, DBNull.Value))
            .AddWithValue("@COD_TIPO_DOCUMENTO", GetValueNothing(tpDoc, 1))
            .AddWithValue("@UF", GetValueNothing(uf, DBNull.Value))
            .AddWithValue("@CNPJ_CPF", GetValueNothing(cpf, DBNull.Value))
            .AddWithValue("@NRO_DDD", GetValueNothing(ddd, DBNull.Value))
            .AddWithValue("@NRO_IMOVEL", GetValueNothing(nroImovel, DBNull.Value))
        End With

        ' The result of the execution is passed straight through, so a failed execution returns
        ' False.
        If oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True) Then

            Return True
        Else
            Return False
        End If

    End Function

    Public Function UpdateObsCli(ByVal codCliente As String,
                               ByVal codTipoObs As String,
                               ByVal sTexto As String,
                               ByVal cn As Object) As Boolean
        '---------------------------------------------
        ' Serve para atualiza qualquer tipo de      '
        '------------observação nesse form.         '
        '---------------------------------------------
        Dim oAdoSeven As New ADOSeven.GenericSql
        ' Unlike VerificaTituloQuitado, this uses a local command and executor, so it does not
        ' disturb the shared oSqlCMD.
        Dim oSqlCmd As New GenericCommand
        Dim sSql As New String(String.Empty)
        Try
            sSql = ComandoTxt.Atualiza_Obs()
            oSqlCmd.Connection = GenericCommand.GenericConnection
            oSqlCmd.CommandText = sSql
            ' This overrides the GenericConnection assigned two lines above, so the update runs on
            ' the caller's connection cn.
            oSqlCmd.Connection = cn
            With oSqlCmd
                .Parameters.AddWithValue("@Texto", sTexto)
                .Parameters.AddWithValue("@codCliente", codCliente)
                .Parameters.AddWithValue("@codTipoObs", codTipoObs)
            End With


            ' A failed execution, or any exception caught below, reaches End Function without a
            ' Return, so the caller gets the Boolean default False.
            If oAdoSeven.GenericExecSqlNonQuery(oSqlCmd, True, False, True, True) Then
                Return True
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Reads the status of title NroTitulo for customer Codcliente. It returns True for status Q or
    ''' T, False for any other status or when no row comes back, and True when the read itself
    ''' fails.
    ''' </summary>
    Public Function VerificaTituloQuitado(ByVal NroTitulo As String, ByVal Codcliente As String) As Boolean
        Dim ods As New DataSet
        Dim sRtn As New String(String.Empty)
        Try
            ' Reuses the module-level oSqlCMD and oAdoSeven, so calling this from inside Pra106
            ' replaces the text and parameters of the report's shared command.
            oSqlCMD.Connection = GenericCommand.GenericConnection
            oSqlCMD.CommandText = ComandoTxt.Titulo_Venda("C")
            oSqlCMD.Parameters.Clear()
            With oSqlCMD.Parameters
                .AddWithValue("@CODCLI", Codcliente)
                .AddWithValue("@Titulo", NroTitulo)
            End With

            If oAdoSeven.GenericReadSql(ods, oSqlCMD, "Titulo", Nothing, True) Then
                ' Walks every table and row, and each row overwrites sRtn, so only the status of
                ' the last row of the last non-empty table is tested.
                For ictNdx As Integer = 0 To ods.Tables.Count - 1
                    If ods.Tables(ictNdx).Rows.Count > 0 Then

                        For Row As Integer = 0 To ods.Tables(ictNdx).Rows.Count - 1
                            sRtn = ods.Tables(ictNdx).Rows(Row)("STS_TITULO_FINANCEIRO")
                        Next
                    End If
                Next

                ' Example: a status of "t" becomes "T" through ToUpper and counts as settled. An
                ' empty sRtn, left when no rows came back, returns False.
                If sRtn.ToUpper = "Q" OrElse sRtn.ToUpper = "T" Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' The case-sensitive comparison treats a failed read as settled, so Pra106 keeps
                ' that title's items in the report.
                Return True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Gives the shared executor and command fresh instances and clears every accumulator and text
    ''' buffer used by Pra106, including the output path sFile.
    ''' </summary>
    Private Sub ZeraVariaveis()
        Try
            oAdoSeven = New ADOSeven.GenericSql
            oSqlCMD = New GenericCommand
            dAux1 = 0.0
            dAux2 = 0.0
            dAux3 = 0.0
            dAux4 = 0.0
            dAux5 = 0.0
            dAux6 = 0.0
            daux7 = 0.0
            daux8 = 0.0
            dDif = 0.0
            sSQL = String.Empty
            sLinha1 = String.Empty
            sLinha2 = String.Empty
            sLinha3 = String.Empty
            sLinha4 = String.Empty
            sLinha5 = String.Empty
            sReplicate = String.Empty
            sReplicate2 = String.Empty
            sReplicate3 = String.Empty
            sBuffer = String.Empty
            sFile = String.Empty
            sCodProd = String.Empty
            sCodDep = String.Empty
            sDscProd = String.Empty
            sNroVda = String.Empty
            sDtaVda = String.Empty
            sCodCliente = String.Empty
            sNroTit = String.Empty
            sAux1 = String.Empty
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds the PRA106 itemized settlement report for the selected customer, period and grid
    ''' rows, writes it to sFile, and then sends it for printing or shows a no-data message.
    ''' </summary>
    Private Sub Pra106(ByVal oretorno As String, ByVal icount As Integer,
                          ByVal fs As FileStream, ByVal vendaDataGridView As DataGridView, ByRef oTela As IWin32Window)

        Dim oDataTemp As New DataTable
        Dim lngForTable As Integer = 0
        Dim sNroVendaAtual As String = String.Empty
        Dim sDtaHraVenda As New String(String.Empty)
        Dim sPeriodo As New String(String.Empty)

        Dim bQuit As Boolean


        Try
            ' The running totals are zeroed here because they are module fields that keep their
            ' values between reports.
            dAux1 = 0.0
            dAux2 = 0.0
            dAux3 = 0.0
            dAux4 = 0.0
            dAux5 = 0.0
            dAux6 = 0.0
            daux7 = 0.0
            daux8 = 0.0

            ' Contém a ordem dos selects pedidos previamente
            ttRelatorio(icount).sOrdem = oretorno

            ' MontaStringSQL is given sSQL and the report slot icount, and the text left in sSQL
            ' is used as the main query.
            Call Publicas.MontaStringSQL(icount, sSQL, vendaDataGridView, oTela)
            oTable = New DataTable

            oSqlCMD.Connection = GenericCommand.GenericConnection
            ' The customer code is placed directly into the SQL text as a quoted literal, with
            ' single quotes doubled, instead of being bound as a parameter. Example: O'Brien
            ' becomes 'O''Brien'.
            oSqlCMD.CommandText = sSQL.Replace("@CODCLIENTE", " '" & publica.oCliDataRow("COD_CLIENTE").ToString().Replace("'", "''") & "' ")
            oSqlCMD.Parameters.Clear()

            ' Dependente
            If Not publica.oDepDepDataRow Is Nothing AndAlso GetValueDBNull(publica.oDepDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                ' A consumer code from the inner dependent row wins over oDepDataRow. When neither
                ' row holds a code, the @CODCONSUMIDOR token stays in the text unchanged.
                oSqlCMD.CommandText = oSqlCMD.CommandText.Replace("@CODCONSUMIDOR", " '" & publica.oDepDepDataRow("COD_CONSUMIDOR").ToString().Replace("'", "''") & "' ")
            ElseIf Not publica.oDepDataRow Is Nothing AndAlso GetValueDBNull(publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty) <> String.Empty Then
                oSqlCMD.CommandText = oSqlCMD.CommandText.Replace("@CODCONSUMIDOR", " '" & publica.oDepDataRow("COD_CONSUMIDOR").ToString().Replace("'", "''") & "' ")
            End If
            ' Periodo
            If Not publica.dateDe = Nothing Then
                ' The start date becomes a literal at 00:00:00 and the end date a literal at
                ' 23:59:59, so both boundary days are fully included.
                oSqlCMD.CommandText = oSqlCMD.CommandText.Replace("@sDataInicio", String.Concat(" '", oData.DToS(publica.dateDe), " 00:00:00' "))
                sPeriodo &= oData.DToC(publica.dateDe)
            End If

            If Not publica.dateAte = Nothing Then
                oSqlCMD.CommandText = oSqlCMD.CommandText.Replace("@sDataFim", String.Concat(" '", oData.DToS(publica.dateAte), " 23:59:59' "))

                ' Period caption cases: both dates give "start ate end", only the end gives
                ' "__/__/____ ate end", only the start gives the start date alone, and neither
                ' gives " Ate __/__/____".
                If sPeriodo = String.Empty Then
                    sPeriodo &= "__/__/____"
                End If

                sPeriodo &= " ate " & oData.DToC(publica.dateAte)
            Else
                If sPeriodo = String.Empty Then
                    sPeriodo &= " Ate __/__/____"
                End If
            End If


            ' Any old file is removed first, so the existence check in Finally only succeeds for a
            ' file produced by this run.
            If File.Exists(sFile) Then
                File.Delete(sFile)
            End If


            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "PRA106", Nothing, True) Then
                ' The report body is only built when the query succeeds and the output file opens.
                ' Otherwise Finally finds no file and shows the no-report message.
                If AbreArqRPF(sFile, fs) Then


                    If Not oLoja.sFantasia Is Nothing Then
                        If sPeriodo = String.Empty Then sPeriodo = "__/__/__ ate " & oData.DToC(drEmpresa("DTA_FATURAMENTO"))

                        ' Widths add up to 78 characters: 20 for the store name, 10 spaces, and 48
                        ' for the right-aligned period, matching the 78-character underscore
                        ' rules.
                        sLinha1 = objSTR.PadR(oLoja.sFantasia, 20, " "c) & _
                          objSTR.Space(10) & _
                          objSTR.PadL("Posição de: " & sPeriodo, 48, " "c)

                        sLinha2 = oLoja.sPriTitle & "-PRA106-Analítico de Quitações" & _
                              objSTR.Space(1) & "Geração : " & DateTime.Now

                        sReplicate = objSTR.Replicate("_", 78)
                    Else
                        If sPeriodo = String.Empty Then sPeriodo = "__/__/__ ate " & oData.DToC(drEmpresa("DTA_FATURAMENTO"))

                        ' Without a store fantasy name, a fixed system name fills the same
                        ' 20-character slot and the title loses the sPriTitle prefix.
                        sLinha1 = objSTR.PadR("Sistema Kuiper", 20, " "c) & _
                          objSTR.Space(10) & _
                          objSTR.PadL("Posição de: " & sPeriodo, 48, " "c)

                        sLinha2 = "PRA106-Analítico de Quitações" & _
                              objSTR.Space(1) & "Geração : " & DateTime.Now

                        sReplicate = objSTR.Replicate("_", 78)
                    End If

                    ' The customer's fantasy name fills 40 columns and the billing percentage is
                    ' right-aligned in 6.
                    sLinha3 = "Empresa: " & objSTR.PadR(publica.oCliDataRow("NOME_FANTASIA"), 40, " "c) & _
                        objSTR.Space(10) & _
                        "% Pagamento: " & objSTR.PadL(CStr(publica.oCliDataRow("PERCT_FATURA")), 6, " "c)

                    sReplicate2 = objSTR.Replicate("_", 78)

                    sLinha4 = "Cod.Loja Orcamen. Matricula       Nome                               Data"

                    sLinha5 = "Código        Produto                       Qtde     Valor   S"

                    sReplicate3 = objSTR.Replicate("_", 78)

                    ' Inicia comando para imprimir

                    sBuffer = "CAB=" & sLinha1 & vbCrLf & _
                             "CAB=" & sLinha2 & vbCrLf & _
                             "CAB=" & sReplicate & vbCrLf & _
                             "CAB=" & sLinha3 & vbCrLf & _
                             "CAB=" & sReplicate2 & vbCrLf & _
                             "CAB=" & sLinha4 & vbCrLf & _
                             "CAB=" & sLinha5 & vbCrLf & _
                             "CAB=" & sReplicate3 & vbCrLf

                    For lngForTable = 0 To oTable.Rows.Count - 1

                        oMsg.Refresh()

                        With oTable.Rows(lngForTable)
                            ' Null quantity or value becomes 0. dAux5 and daux7 add up every row's
                            ' quantity and value, including rows left out of the report as
                            ' unsettled.
                            dAux1 = CDec(GetValueDBNull(.Item("QTD_PEDIDO"), 0))
                            dAux3 = CDec(GetValueDBNull(.Item("VLR_ITEM"), 0))

                            'Soma itens
                            dAux5 = dAux5 + dAux1
                            daux7 = daux7 + dAux3
                            'verifica se o quit e uti
                            If dAux1 < 0 Then
                                ' A negative quantity marks the item U. Any other quantity,
                                ' including zero, marks it Q.
                                sAux1 = "U"
                            Else
                                sAux1 = "Q"
                            End If

                            'Verifica se o titulo continua quitado
                            If (.Item("STS_TITULO_FINANCEIRO").ToString().ToUpper() = "T") Then
                                ' Only rows with status T are checked again against the title
                                ' table. Any other status is taken as settled without a query.
                                bQuit = VerificaTituloQuitado(.Item("NRO_TITULO_FINANCEIRO"), .Item("COD_CLIENTE"))
                            Else
                                bQuit = True
                            End If

                            'tem q ser diferente e quit true
                            If sNroVendaAtual <> .Item("NRO_VENDA").ToString() AndAlso bQuit <> False Then
                                'verifica se eh o primeiro registro, para nao gerar sem necessidade
                                If sNroVendaAtual <> String.Empty Then
                                    'verifica se o registro anterior eh o penult, pois o ultimo reg acumula a nf.
                                    If lngForTable - 1 < oTable.Rows.Count - 1 Then
                                        Try
                                            oSqlCMD.Parameters.Clear()
                                            oDataTemp.Clear()
                                            ' Before starting a new sale, the totals for the
                                            ' previous sale are fetched using the previous row's
                                            ' customer, sale number and timestamp. oDataTemp is
                                            ' emptied first so the earlier sale's row is not left
                                            ' in the table.
                                            sSQL = ComandoTxt.PRA106("A") 'Retorna o total das vendas

                                            oSqlCMD.CommandText = sSQL
                                            oSqlCMD.Connection = GenericCommand.GenericConnection

                                            oSqlCMD.Parameters.AddWithValue("@codCliente", oTable.Rows(lngForTable - 1)("COD_CLIENTE"))
                                            oSqlCMD.Parameters.AddWithValue("@NROVENDA", oTable.Rows(lngForTable - 1)("NRO_VENDA"))
                                            oSqlCMD.Parameters.AddWithValue("@DTAHRAVENDA", oTable.Rows(lngForTable - 1)("DTA_HRA_VENDA"))

                                            If oAdoSeven.GenericReadSql(oDataTemp, oSqlCMD, "PRA106", Nothing, True) Then

                                                '- Montando o campo de Totais.
                                                sBuffer &= " Total Bruto:   " & objSTR.PadL(Format(oDataTemp.Rows(0).Item("VLR_VENDA") + oDataTemp.Rows(0).Item("DESCONTO"), ",###,###,##0.00"), 10, " "c)
                                                ' Gross is shown as VLR_VENDA plus DESCONTO, and the
                                                ' discount is shown separately.
                                                sBuffer &= " Desconto:   " & objSTR.PadL(Format(oDataTemp.Rows(0).Item("DESCONTO"), ",###,###,##0.00"), 10, " "c)
                                                ' Commas are turned into dots before Val because Val
                                                ' only reads a dot as the decimal separator.
                                                ' Example: "12,50" becomes 12.5, while "1.234,50"
                                                ' would become "1.234.50" and Val stops after 1.234.
                                                sBuffer &= " Total Líquido:   " & objSTR.PadL(Format(Val(oDataTemp.Rows(0).Item("VLR_PAGAMENTO").ToString.Replace(",", ".")), ",###,###,##0.00"), 10, " "c) & vbCrLf
                                                'Soma total geral da NF
                                                daux8 = daux8 + Val(oDataTemp.Rows(0).Item("VLR_PAGAMENTO").ToString.Replace(",", "."))
                                                ' daux8 accumulates net payments and dAux6
                                                ' accumulates discounts over all sales. Only daux8
                                                ' is printed, in the grand total.
                                                dAux6 = dAux6 + Val(oDataTemp.Rows(0).Item("DESCONTO").ToString.Replace(",", "."))

                                            End If
                                        Catch ex As Exception
                                            ' A failure here shows the message and the loop goes
                                            ' on, so that sale simply prints without its totals.
                                            System.Windows.Forms.MessageBox.Show(ex.Message)
                                        End Try
                                    End If
                                    ' A blank line separates one sale's block from the next. It is
                                    ' not added before the first sale.
                                    sBuffer &= objSTR.Space(10) & vbCrLf
                                End If
                                'pula linha, no caso if, a segunda condição.
                                sBuffer &= objSTR.PadR(.Item("COD_LOJA").ToString(), 7, " "c) & " " & _
                                                objSTR.PadL(.Item("NRO_VENDA").ToString(), 7, "0"c) & " " & _
                                                objSTR.PadR(.Item("COD_DEPENDENTE").ToString(), 15, " "c) & " " & _
                                                objSTR.PadR(.Item("NOME_CONSUMIDOR").ToString(), 34, " "c) & " " & _
                                                objSTR.PadR(.Item("DTA_HRA_VENDA").ToString(), 10, " "c) & vbCrLf

                                ' The current sale is recorded only after its header is printed.
                                ' Later rows with this number go to the Else branch and print item
                                ' lines only.
                                sNroVendaAtual = .Item("NRO_VENDA").ToString()

                                ' Item line: product code in 14 columns, description in 25,
                                ' quantity with three decimals in 7, value with two decimals in 9,
                                ' then the U or Q flag.
                                sBuffer &= " " & objSTR.PadR(.Item("COD_PRODUTO").ToString(), 14, " "c) & " " & _
                                                 objSTR.PadR(.Item("DSC_PRODUTO").ToString(), 25, " "c) & "  " & _
                                                 objSTR.PadL(Format(dAux1, "##0.000"), 7, " "c) & " " & _
                                                 objSTR.PadL(Format(dAux3, "##,##0.00"), 9, " "c) & "  " & _
                                                 sAux1 & vbCrLf
                            Else
                                ' Later items of the current sale are printed only when settled.
                                ' An unsettled row adds to the running sums but prints nothing.
                                If bQuit Then
                                    sBuffer &= " " & objSTR.PadR(.Item("COD_PRODUTO").ToString(), 14, " "c) & " " & _
                                         objSTR.PadR(.Item("DSC_PRODUTO").ToString(), 25, " "c) & "  " & _
                                         objSTR.PadL(Format(dAux1, "##0.000"), 7, " "c) & " " & _
                                         objSTR.PadL(Format(dAux3, "##,##0.00"), 9, " "c) & "  " & _
                                         sAux1 & vbCrLf
                                End If
                            End If


                            ' The last row has no following sale to trigger its totals, so the
                            ' totals for the final sale are fetched here using query variant B.
                            If lngForTable = oTable.Rows.Count - 1 Then
                                Try
                                    oSqlCMD.Parameters.Clear()
                                    oDataTemp.Clear()
                                    sSQL = ComandoTxt.PRA106("B")

                                    oSqlCMD.CommandText = sSQL
                                    oSqlCMD.Connection = GenericCommand.GenericConnection

                                    oSqlCMD.Parameters.AddWithValue("@codCliente", .Item("COD_CLIENTE").ToString())
                                    oSqlCMD.Parameters.AddWithValue("@NROVENDA", .Item("NRO_VENDA").ToString())
                                    oSqlCMD.Parameters.AddWithValue("@DTAHRAVENDA", .Item("DTA_HRA_VENDA"))

                                    ' Any error in this block shows the message, and the last
                                    ' sale prints without totals.
                                    If oAdoSeven.GenericReadSql(oDataTemp, oSqlCMD, "PRA106", Nothing, True) Then
                                        'Monta total geral...
                                        sBuffer &= " Total Bruto:   " & objSTR.PadL(Format(oDataTemp.Rows(0).Item("VLR_VENDA") + oDataTemp.Rows(0).Item("DESCONTO"), ",###,###,##0.00"), 10, " "c)
                                        sBuffer &= " Desconto:   " & objSTR.PadL(Format(oDataTemp.Rows(0).Item("DESCONTO"), ",###,###,##0.00"), 10, " "c)
                                        sBuffer &= " Total Líquido:   " & objSTR.PadL(Format(Val(oDataTemp.Rows(0).Item("VLR_PAGAMENTO").ToString.Replace(",", ".")), ",###,###,##0.00"), 10, " "c) & vbCrLf

                                        'Soma total geral da NF
                                        daux8 = daux8 + Val(oDataTemp.Rows(0).Item("VLR_PAGAMENTO").ToString.Replace(",", "."))
                                        dAux6 = dAux6 + Val(oDataTemp.Rows(0).Item("DESCONTO").ToString.Replace(",", "."))
                                    End If
                                Catch ex As Exception
                                    System.Windows.Forms.MessageBox.Show(ex.Message)
                                End Try
                            End If
                        End With
                    Next lngForTable
                    ' The grand total shows daux8, the sum of net payments, right-aligned in 15
                    ' columns after a 62-column label.
                    sBuffer &= vbCrLf & objSTR.PadR(" Total Geral :", 62, " "c) & objSTR.PadL(Format(daux8, "###,###,##0.00"), 15, " "c)


                    ' The whole report is written to the stream in one call, after every row has
                    ' been processed.
                    osFile.AddText(fs, sBuffer)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Pra106", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The stream is closed before the existence check and the send, so the file is
            ' complete when it is handed over.
            If Not fs Is Nothing Then
                fs.Flush()
                fs.Close()
                fs.Dispose()
            End If

            If File.Exists(sFile) Then

                ' The report code from ttRelatorio(icount) and the store code go to EnvImp along
                ' with the file path.
                SReport.EnvImp("Relatório Gerado", ttRelatorio(icount).sCodigo, sFile, oTela, sCodLoja)
            Else
                System.Windows.Forms.MessageBox.Show("Não ha relatório para esta seleção.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes the marked sales and the customer to ELLETEC.INI. The path depends on the current
    ''' working directory.
    ''' </summary>
    Private Sub AlimentaArquivoElletec(ByVal sCliente As String,
                    ByVal vendaDataGridView As System.Windows.Forms.DataGridView)

        Dim sBuffer As New String(String.Empty)
        Dim sAux As New String(String.Empty)
        Dim swPrinter As StreamWriter = Nothing
        Dim sFilePrinter As String = String.Empty
        sFilePrinter = CurDir() & "\ELLETEC.INI"
        Try


            sAux = "("

            ' Builds a quoted, comma-separated list in parentheses from coluna1 of every row whose
            ' MARCAR cell is True. Example: marked 101 and 205 give ('101','205').
            For iRows = 0 To vendaDataGridView.Rows.Count - 1
                If vendaDataGridView.Rows(iRows).Cells("MARCAR").Value = True Then
                    sAux &= "'" & vendaDataGridView.Rows(iRows).Cells("coluna1").Value & "',"
                End If
            Next

            ' Drops the trailing comma. With no marked rows this removes the opening parenthesis
            ' instead, so the value written is just ")".
            sAux = Left(sAux, Len(sAux) - 1)
            ' sAux already ends with a line break, so in the manual INI text below, [CLIENTE]
            ' starts on its own line.
            sAux &= ")" & vbCrLf


            ' An existing file is updated key by key through objINI, so other sections and keys in
            ' it are kept.
            If File.Exists(sFilePrinter) Then
                objINI.VarIni("VENDAS", "VENDAS", sAux, sFilePrinter, "W")
                objINI.VarIni("CLIENTE", "CLIENTE", sCliente, sFilePrinter, "W")
            Else
                ' When the file does not exist, the two sections are written as plain text in the
                ' system's default ANSI code page, and WriteLine adds a final line break.
                sBuffer = "[VENDAS]" & vbCrLf

                sBuffer &= "VENDAS="
                sBuffer &= sAux

                sBuffer &= "[CLIENTE]" & vbCrLf
                sBuffer &= "CLIENTE=" & sCliente & vbCrLf

                swPrinter = New StreamWriter(New FileStream(sFilePrinter, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                swPrinter.WriteLine(sBuffer.ToString())
                swPrinter.Close()
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Erro AlimentaArquivoElletec", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The writer is closed again here, so the file handle is also released when a write
            ' fails. Closing a writer that is already closed does no harm.
            If Not swPrinter Is Nothing Then
                swPrinter.Close()
            End If
        End Try
    End Sub


End Module
