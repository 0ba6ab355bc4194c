''' <summary>
''' Shows a client's cheque payments as a report, listing it in VisualizarListBox and writing the
''' same lines to a per-user text file, which is then printed from that file. On load it reads the
''' selected client and dependent rows from TorneRia.publica, picks a consumer filter, runs one
''' query for payments with means of payment "2", and writes one line per payment with store, date,
''' cheque count and amount, plus subtotals and grand totals. The writer is closed when loading
''' ends, so prtDoc_PrintPage can reopen the file through sPath and read it back page by page. F7
''' opens the prtimp dialog on prtDoc and F9 closes the form.
''' </summary>
Public Class FormDch001
    Private oGenericAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Reused for both queries in Load; its parameters are cleared before each query is built, so
    ''' no values carry over from one query to the next.
    ''' </summary>
    Private oCommand As New Conexao.GenericCommand

    Private sString As String
    Private sTexto As String

    ''' <summary>
    ''' Set by the caller before the form loads; it becomes part of the report file name, so each
    ''' user writes a separate Cheque file in the current directory.
    ''' </summary>
    Public sUser As String

    Public oPub As New TorneRia.publica
    ''' <summary>
    ''' Holds the payment rows of the last load; it is recreated at the start of Load so no earlier
    ''' rows remain.
    ''' </summary>
    Private dtPagto As New DataTable

    Private oAbriArq As System.IO.FileStream
    Private oFile As New Auxiliares.SStrings
    Private oData As New Auxiliares.Data
    ''' <summary>
    ''' Writer for the report file; it is disposed in Load's Finally, which flushes and closes the
    ''' file before printing reads it, and it is disposed again when the form closes.
    ''' </summary>
    Private stFile As System.IO.StreamWriter
    Private pdoc As New Printing.PrintDocument()

    ''' <summary>
    ''' Full path of the report file, built in Load and read back by prtDoc_PrintPage.
    ''' </summary>
    Private sPath As String
    Private oAux As New Auxiliares.Auxiliar

    ''' <summary>
    ''' Reader kept open between PrintPage calls so each page continues where the previous one
    ''' stopped; it is set back to Nothing at end of file or on error so the next print starts at
    ''' the top.
    ''' </summary>
    Private srImpressao As System.IO.StreamReader

    Private Sub f7Button_Click(sender As System.Object, e As System.EventArgs) Handles f7Button.Click
        Try
            ' The dialog works on prtDoc, whose PrintPage handler reads the text file written in
            ' Load.
            prtimp.Document = prtDoc
            prtimp.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormDch001_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' The writer was already disposed in Load, and a second Dispose on a StreamWriter has
            ' no effect; the empty Catch also absorbs the case where stFile is Nothing.
            stFile.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormDch001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' F7 and F9 act like the two buttons by calling their click handlers directly.
            Select Case e.KeyValue
                Case Keys.F7 : f7Button_Click(sender, New System.EventArgs)
                Case Keys.F9 : f9Button_Click(sender, New System.EventArgs)
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDch001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormDch001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim decVlrPaginaTot As Decimal = 0
        Dim decTotPago As Decimal = 0
        Dim decVlrAtual As Decimal = 0
        Dim sVenda As String = New String("")

        Dim sConsultCons As String = New String("")

        Dim tblDep As New DataTable()

        Try

            VisualizarListBox.Items.Clear()
            dtPagto = New DataTable()

            ' CurDir is the process's current directory at run time; any old file at this path is
            ' deleted and a new one is created on every load.
            sPath = CurDir() & "\Cheque" & sUser & ".txt"

            'Apaga o arquivo txt caso o mesmo exista
            If System.IO.File.Exists(sPath) Then System.IO.File.Delete(sPath)

            ' Preparação do arquivo Texto
            oAbriArq = New System.IO.FileStream(sPath, System.IO.FileMode.Create)
            ' Encoding.Default is also used by the reader in prtDoc_PrintPage, so the text reads
            ' back with the same encoding it was written in.
            stFile = New System.IO.StreamWriter(oAbriArq, System.Text.Encoding.Default)

            sString = String.Empty

            ' Command 
            oCommand.Connection = Conexao.GenericCommand.GenericConnection

            ' 
            ' Busca se o Cliente é Rede e se é dependente (Qualquer nível de dependência)
            ' 

            If TorneRia.publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.Rede AndAlso TorneRia.publica.oDepDataRow Is Nothing Then

                ' Runs only for a Rede client with no dependent chosen: takes the first secondary
                ' consumer row whose consumer is related to itself, and its COD_CONSUMIDOR then
                ' drives both the cheque count and the main filter.
                oCommand.CommandText = _
                " SELECT  TOP 1 " & _
                " SEC.COD_CONSUMIDOR, " & _
                " SEC.COD_CONSUMIDOR_RELAC, " & _
                " (SELECT FLAG_MILHAGEM FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE = SEC.COD_CLIENTE AND COD_CONSUMIDOR = SEC.COD_CONSUMIDOR_RELAC) AS FLAG_MILHAGEM" & _
                " FROM TB_CONSUMIDOR_SEC SEC " & vbNewLine & _
                " WHERE " & vbNewLine & _
                " SEC.COD_CLIENTE = @CODCLI AND " & vbNewLine & _
                " SEC.COD_CONSUMIDOR = SEC.COD_CONSUMIDOR_RELAC " & vbNewLine

                oCommand.Parameters.Clear()
                oCommand.Parameters.AddWithValue("@CODCLI", TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"))

                ' If the lookup fails or finds no row, the cheque count only matches payment rows
                ' with no consumer.
                If oGenericAdo.GenericReadSql(tblDep, oCommand, "Dep", Nothing, True) AndAlso tblDep.Rows.Count > 0 Then
                    sConsultCons = " COD_CONSUMIDOR = @CODDEP "
                Else
                    sConsultCons = " COD_CONSUMIDOR IS NULL "
                End If

            Else

                ' In every other case the count subquery matches the consumer of the outer payment
                ' row.
                sConsultCons = " COD_CONSUMIDOR=FORMA.COD_CONSUMIDOR "

            End If


            ' QTD_CHEQUE counts payment rows with the same payment number, store, client and
            ' consumer condition; VLR_ATUAL sums 'H' financial titles of that payment and movement
            ' time that fall due after the company's billing date.
            oCommand.CommandText = " SELECT   " & vbNewLine & _
            "  FORMA.NRO_PAGAMENTO AS NRO_VENDA,  " & vbNewLine & _
            "  FORMA.COD_LOJA ,  " & vbNewLine & _
            "  FORMA.DTA_HRA_MOVIMENTACAO AS DTA_HRA_VENDA ,  " & vbNewLine & _
            "  FORMA.VLR_PAGAMENTO AS VLR_PAGO, " & vbNewLine & _
            "  ISNULL((SELECT COUNT(*)   " & vbNewLine & _
            "  				FROM TB_PAGAMENTOS  " & vbNewLine & _
            "  				WHERE   " & vbNewLine & _
            "  				NRO_PAGAMENTO = FORMA.NRO_PAGAMENTO AND   " & vbNewLine & _
            "  				COD_MEIO_PAGAMENTO = @CODPAGTO AND  " & vbNewLine & _
            "  				COD_LOJA = FORMA.COD_LOJA AND   " & vbNewLine & _
            "  				COD_CLIENTE = FORMA.COD_CLIENTE AND  " & vbNewLine & _
            "  				" & sConsultCons & "),0) AS QTD_CHEQUE,  " & vbNewLine & _
            "  ISNULL((SELECT SUM(VLR_TITULO)   " & vbNewLine & _
            "  				FROM TB_TITULO_FINANCEIRO  " & vbNewLine & _
            "  				WHERE   " & vbNewLine & _
            "  				NRO_PAGAMENTO = FORMA.NRO_PAGAMENTO AND   " & vbNewLine & _
            "  				DTA_HRA_MOVIMENTACAO = FORMA.DTA_HRA_MOVIMENTACAO AND " & vbNewLine & _
            "  				COD_LOJA = FORMA.COD_LOJA AND " & vbNewLine & _
            "  				FLG_TITULO_FINANCEIRO = 'H' AND " & vbNewLine & _
            "  				DTA_VENCIMENTO > @DTA ),0) AS VLR_ATUAL  " & vbNewLine & _
            "  FROM TB_PAGAMENTOS AS FORMA   " & vbNewLine & _
            "  WHERE   " & vbNewLine & _
            "  COD_CLIENTE = @CODCLI AND  " & vbNewLine & _
            "  COD_MEIO_PAGAMENTO = @CODPAGTO "

            oCommand.Parameters.Clear()


            ' tblDep has rows only when the lookup above ran and found one, so this filter applies
            ' only in that case.
            If TorneRia.publica.oCliDataRow.Item("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.Rede AndAlso tblDep.Rows.Count > 0 Then

                oCommand.CommandText += " AND COD_CONSUMIDOR = @CODDEP "

            End If

            If TorneRia.publica.oDepDataRow IsNot Nothing Then
                oCommand.CommandText += " AND COD_CONSUMIDOR = @CODCONS "
            End If

            ' Ordering by payment number keeps the rows of one payment together, which the
            ' grouping loop below depends on.
            oCommand.CommandText += " ORDER BY FORMA.NRO_PAGAMENTO "

            With oCommand.Parameters
                .AddWithValue("@CODCLI", TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"))
                ' The same code fills both the outer filter and the cheque-count subquery.
                .AddWithValue("@CODPAGTO", "2")
                .AddWithValue("@dta", Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))

                ' When both a dependent and a dependent's dependent are selected, the deeper one
                ' supplies @CODCONS.
                If TorneRia.publica.oDepDataRow IsNot Nothing AndAlso TorneRia.publica.oDepDepDataRow Is Nothing Then
                    .AddWithValue("@CODCONS", TorneRia.publica.oDepDataRow.Item("COD_CONSUMIDOR"))
                ElseIf TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                    .AddWithValue("@CODCONS", TorneRia.publica.oDepDepDataRow.Item("COD_CONSUMIDOR"))
                End If

                If tblDep.Rows.Count > 0 Then
                    .AddWithValue("@CODDEP", tblDep.Rows.Item(0).Item("COD_CONSUMIDOR"))
                End If

            End With

            ' The client header is written whenever the query succeeds, even with no rows; the
            ' payment list and totals follow only when rows exist.
            If oGenericAdo.GenericReadSql(dtPagto, oCommand, "Pagamento", Nothing, True) Then

                stFile.WriteLine("Cliente: " & oFile.PadL(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"), 7, " ") & _
                                     " - " & oFile.PadR(TorneRia.publica.oCliDataRow.Item("NOME_FANTASIA"), 40, " ") & vbCrLf & vbCrLf)

                VisualizarListBox.Items.Add("Cliente: " & oFile.PadL(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"), 7, " ") & _
                                      " - " & oFile.PadR(TorneRia.publica.oCliDataRow.Item("NOME_FANTASIA"), 40, " "))

                If dtPagto.Rows.Count > 0 Then

                    stFile.WriteLine("Loja" & vbCrLf)

                    VisualizarListBox.Items.Add(" ")
                    VisualizarListBox.Items.Add("Loja")

                    For i As Integer = 0 To dtPagto.Rows.Count - 1

                        ' A new group starts when NRO_VENDA differs from the last value seen; a
                        ' null NRO_VENDA goes to the Else branch and joins the current group.
                        ' Example: payments 10, 10, 11 with values 50, 30, 20 give a header for 10
                        ' (subtotal 50) and a continuation line (80). On 11, the separator and 80
                        ' are written before the header for 11, and the last row closes with 20.
                        If dtPagto.Rows.Item(i).Item("NRO_VENDA") IsNot DBNull.Value AndAlso sVenda <> dtPagto.Rows.Item(i).Item("NRO_VENDA") Then

                            sVenda = dtPagto.Rows.Item(i).Item("NRO_VENDA").ToString

                            ' The first group has nothing before it to close.
                            If i > 0 Then

                                stFile.WriteLine(oFile.PadL("-----------", 66, " ") & vbCrLf)
                                VisualizarListBox.Items.Add(oFile.PadL("-----------", 66, " "))
                                stFile.WriteLine(oFile.PadL(decTotPago.ToString, 66, " ") & vbCrLf)
                                VisualizarListBox.Items.Add(oFile.PadL(decTotPago.ToString, 66, " "))
                                VisualizarListBox.Items.Add(" ")

                            End If

                            decTotPago = 0
                            ' Each WriteLine also appends vbCrLf, so the file gets a blank line
                            ' after most lines while the list box does not.
                            stFile.WriteLine(oFile.PadR(dtPagto.Rows.Item(i).Item("COD_LOJA"), 5, " ") & oData.DToC(CType(dtPagto.Rows.Item(i).Item("dta_hra_venda"), Date)) & _
                                             oFile.PadL("", 7, " ") & oFile.PadL(dtPagto.Rows.Item(i).Item("qtd_cheque"), 2, "0") & _
                                             oFile.PadL("=", 30, " ") & oFile.PadL(dtPagto.Rows.Item(i).Item("vlr_pago"), 12, " "))

                            VisualizarListBox.Items.Add(oFile.PadR(dtPagto.Rows.Item(i).Item("COD_LOJA"), 5, " ") & oData.DToC(CType(dtPagto.Rows.Item(i).Item("dta_hra_venda"), Date)) & _
                                                        oFile.PadL(" ", 7, " ") & oFile.PadL(dtPagto.Rows.Item(i).Item("qtd_cheque"), 2, "0") & _
                                                        oFile.PadL("=", 30, " ") & oFile.PadL(dtPagto.Rows.Item(i).Item("vlr_pago"), 12, " "))
                            decTotPago += dtPagto.Rows.Item(i).Item("vlr_pago")
                            ' VLR_ATUAL is added only from the first row of each payment number,
                            ' so continuation rows never add it again.
                            decVlrAtual += dtPagto.Rows.Item(i).Item("vlr_atual")

                        Else

                            ' Continuation rows of the same payment show only the amount and add
                            ' to the running subtotal.
                            stFile.WriteLine(oFile.PadL(oFile.PadL("", 44, " ") & dtPagto.Rows.Item(i).Item("vlr_pago"), 12, " ") & vbCrLf)
                            VisualizarListBox.Items.Add(oFile.PadL(oFile.PadL("", 44, " ") & dtPagto.Rows.Item(i).Item("vlr_pago"), 12, ControlChars.NullChar))
                            decTotPago += dtPagto.Rows.Item(i).Item("vlr_pago")

                        End If

                        ' The last row closes its own group here, because no later row will reach
                        ' the closing block above.
                        If i = dtPagto.Rows.Count - 1 Then
                            stFile.WriteLine(oFile.PadL("-----------", 66, " ") & vbCrLf)
                            VisualizarListBox.Items.Add(oFile.PadL("-----------", 66, " "))
                            stFile.WriteLine(oFile.PadL(decTotPago.ToString, 66, " ") & vbCrLf)
                            VisualizarListBox.Items.Add(oFile.PadL(decTotPago.ToString, 66, " "))
                        End If

                        ' The grand total sums vlr_pago over every row whatever its group; in the
                        ' example it reaches 100.
                        decVlrPaginaTot += dtPagto.Rows.Item(i).Item("vlr_pago")

                    Next

                    VisualizarListBox.Items.Add(" ")
                    ' FormatDec formats each total to two decimals before it is padded into the
                    ' closing lines.
                    stFile.WriteLine("Total (compras) " & _
                                     oFile.PadL("=" & oFile.PadL(oAux.FormatDec(decVlrPaginaTot.ToString, 2, True), 12, " "), 50, " ") & vbCrLf)

                    VisualizarListBox.Items.Add("Total (compras) " & _
                                     oFile.PadL("=" & oFile.PadL(oAux.FormatDec(decVlrPaginaTot.ToString, 2, True), 12, " "), 50, " "))

                    stFile.WriteLine("Venda Atual (Cheque) " & _
                                     oFile.PadL("=" & oFile.PadL(oAux.FormatDec(decVlrAtual.ToString, 2, True), 12, " "), 45, " ") & vbCrLf)

                    VisualizarListBox.Items.Add("Venda Atual (Cheque) " & _
                                     oFile.PadL("=" & oFile.PadL(oAux.FormatDec(decVlrAtual.ToString, 2, True), 12, " "), 45, " "))

                    stFile.WriteLine(oFile.PadL("-----------", 66, " ") & vbCrLf)
                    VisualizarListBox.Items.Add(oFile.PadL("-----------", 66, " "))

                    stFile.WriteLine("Total" & oFile.PadL(oAux.FormatDec(decVlrPaginaTot.ToString, 2, True), 61, " ") & vbCrLf)

                    VisualizarListBox.Items.Add("Total" & oFile.PadL(oAux.FormatDec(decVlrPaginaTot.ToString, 2, True), 61, " "))

                End If

            Else

                ' When the query fails, the same header and totals are written with the literal
                ' 0,00, so the report keeps its layout.
                stFile.WriteLine("Cliente: " & oFile.PadL(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"), 7, " ") & _
                                     " - " & oFile.PadR(TorneRia.publica.oCliDataRow.Item("NOME_FANTASIA"), 40, " ") & vbCrLf & vbCrLf)

                VisualizarListBox.Items.Add("Cliente: " & oFile.PadL(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE"), 7, " ") & _
                                      " - " & oFile.PadR(TorneRia.publica.oCliDataRow.Item("NOME_FANTASIA"), 40, " "))

                VisualizarListBox.Items.Add(" ")

                stFile.WriteLine("Total (compras) " & _
                                 oFile.PadL("=" & oFile.PadL("0,00", 12, " "), 50, " ") & vbCrLf)

                VisualizarListBox.Items.Add("Total (compras) " & _
                                 oFile.PadL("=" & oFile.PadL("0,00", 12, " "), 50, " "))

                stFile.WriteLine("Venda Atual (Cheque) " & _
                                 oFile.PadL("=" & oFile.PadL("0,00", 12, " "), 45, " ") & vbCrLf)

                VisualizarListBox.Items.Add("Venda Atual (Cheque) " & _
                                 oFile.PadL("=" & oFile.PadL("0,00", 12, " "), 45, " "))

                stFile.WriteLine(oFile.PadL("-----------", 66, " ") & vbCrLf)
                VisualizarListBox.Items.Add(oFile.PadL("-----------", 66, " "))

                stFile.WriteLine("Total" & oFile.PadL("0,00", 61, " ") & vbCrLf)
                VisualizarListBox.Items.Add("Total" & oFile.PadL("0,00", 61, " "))

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormDch001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closing the writer here flushes the file so the print handler can open it through
            ' sPath; an error part-way still leaves a closed, partial file.
            If stFile IsNot Nothing Then stFile.Dispose()
        End Try

    End Sub

    Private Sub f9Button_Click(sender As System.Object, e As System.EventArgs) Handles f9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub pdoc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Static keeps the character offset across PrintPage calls of one print job; it is reset
        ' to 0 when the text ends so the next job starts over.
        Static characters As Integer

        Dim mainFont As New Font("Microsoft Sans Serif", 24)

        ' Calculate the total height of the printer page.
        Dim pa As Printing.PageSettings = pdoc.DefaultPageSettings

        Dim heightPage As Integer = pa.PaperSize.Height - pa.Margins.Top - pa.Margins.Bottom
        Dim widthPage As Integer = pa.PaperSize.Width - pa.Margins.Left - pa.Margins.Right

        Dim leftMargin As Integer = pa.Margins.Left
        Dim topMargin As Integer = pa.Margins.Top


        ' Switch the height and width so the width is greater.
        If (pdoc.DefaultPageSettings.Landscape) Then
            ' In landscape the printable sizes are swapped so that the width is the longer side.
            Dim temp As Integer = heightPage
            heightPage = widthPage
            widthPage = temp
        End If


        ' Calculate the number of lines per page.
        Dim linesPerPage As Integer = CInt(heightPage / mainFont.Height)
        Dim rectPrintingArea As New RectangleF(leftMargin, topMargin, widthPage, heightPage)
        ' Create a new StringFormat object for formatting the layout.
        Dim fmt As New StringFormat(StringFormatFlags.LineLimit)

        Dim linesFilled As Integer
        Dim charsFitted As Integer

        ' Mid is 1-based, hence characters + 1; MeasureString with LineLimit reports how many
        ' characters fit in whole lines of the page area, and that count advances the offset.
        e.Graphics.MeasureString(Mid(sTexto, characters + 1), mainFont, New SizeF(widthPage, heightPage), fmt, _
                                  charsFitted, linesFilled)
        e.Graphics.DrawString(Mid(sTexto, characters + 1), mainFont, Brushes.Black, rectPrintingArea, fmt)
        characters += charsFitted


        ' Another page is requested until the offset reaches the end of sTexto.
        If (characters < sTexto.Length) Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            characters = 0
        End If

    End Sub


    Private Sub prtDoc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles prtDoc.PrintPage

        Try
            Dim sLinha As String = New String("")
            Dim fonte As New Font("Courier New", 10)
            ' Opened on the first page of a print or preview and reused for the pages that follow.
            If srImpressao Is Nothing Then srImpressao = New System.IO.StreamReader(sPath, System.Text.Encoding.Default)
            Dim s As System.IO.StreamReader = srImpressao

            Dim iMax As Integer
            Dim iLinha As Integer
            Dim altura As Single

            iLinha = 1

            ' Lines per page are the margin height divided by the font height. For example, 900
            ' over 15 gives 60, and because the loop runs while iLinha < iMax starting at 1, at
            ' most 59 lines are drawn. Lines are spaced a fixed 15 units apart whatever the font
            ' height.
            iMax = CInt(e.MarginBounds.Height / fonte.GetHeight(e.Graphics))

            altura = 0
            ' A blank string is drawn at the top, and text then starts 15 units down, at x 10.
            e.Graphics.DrawString(" " & vbCrLf, fonte, Brushes.Black, 10, altura)
            altura = 15

            While iLinha < iMax

                sLinha = s.ReadLine
                If sLinha Is Nothing Then
                    Exit While
                End If
                e.Graphics.DrawString(sLinha, fonte, Brushes.Black, 10, altura)
                iLinha += 1
                altura += 15

            End While

            ' Only a Nothing from ReadLine ends the job; reaching iMax leaves sLinha set and asks
            ' for another page.
            If sLinha Is Nothing Then
                e.HasMorePages = False
                s.Dispose()
                srImpressao = Nothing
            Else
                e.HasMorePages = True
            End If


        Catch ex As Exception
            ' On error the reader is dropped, so a new print or preview starts again from the
            ' file's first line.
            e.HasMorePages = False
            If srImpressao IsNot Nothing Then srImpressao.Dispose()
            srImpressao = Nothing
            MessageBox.Show(Me, ex.Message, "Erro prtDoc_PrintPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub prtimp_MaximizedBoundsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles prtimp.MaximizedBoundsChanged

        Try

            ' Shows the dialog's AutoSizeMode whenever its maximized bounds change, and any error
            ' is ignored.
            MessageBox.Show(prtimp.AutoSizeMode)
        Catch ex As Exception
        End Try

    End Sub


    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' The timer is disabled first so WinTop000 runs once per enable; if the call fails,
            ' the timer is switched back on and the call is retried on the next tick.
            Timer1.Enabled = False
            Auxiliares.Publicas.objAUX.WinTop000(Me.Handle)

        Catch ex As Exception
            Timer1.Enabled = True
        End Try
    End Sub

End Class
