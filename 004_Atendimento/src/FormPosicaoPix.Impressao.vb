' Prints cash-register texts by three routes. Imprimir writes the text without accents, plus
' trailing blank lines and a "<gui></gui>" marker, to a file named after the register in the
' current directory. It then copies that file onto a COM or "USB" port name, or hands it to
' prtDoc, whose PrintPage handler reads it through the shared _ReadFileImprimir reader.
' ImpSangriaNfcE builds a pipe-joined non-fiscal entry/exit slip and sends it through
' ImpressoraFiscal.Nfce. ExtratoSAT builds a per-date statement array with totals per payment
' method and sends it to a SAT printer.
Imports Almevik.ProPublicas
Imports Conexao.Util
Imports Almevik.Produto
Imports Almevik.ClassEstrutura
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports ClassSAT
Imports System.Drawing.Printing

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    Private Sub Imprimir(ByVal sCaixa As String, ByVal sTexto As String)
        Dim sPortaPrinter As New String(String.Empty)
        Dim sArquivo As New String(String.Empty)

        ' Cleared first so the Finally block closes only a reader opened by this call; the port
        ' route never sets it.
        _ReadFileImprimir = Nothing

        Try
            ' For register "03" the file is 03.txt in the current directory, so every call for the
            ' same register reuses one file name.
            sArquivo = CurDir() & "\" & sCaixa & ".txt"
            If System.IO.File.Exists(sArquivo) Then
                System.IO.File.Delete(sArquivo)
            End If
            Dim stream2 As New System.IO.FileStream(sArquivo, System.IO.FileMode.Create)
            Dim objWriter2 As New System.IO.StreamWriter(stream2, System.Text.Encoding.Default)
            ' Write, not WriteLine, so the text ends where the caller's text ends.
            ' Encoding.Default is the system ANSI code page.
            objWriter2.Write(objSTR.SemAcento(sTexto))
            ' Each WriteLine(vbCrLf) emits two line breaks, so these four calls add eight line
            ' ends before the marker.
            objWriter2.WriteLine(vbCrLf)
            objWriter2.WriteLine(vbCrLf)
            objWriter2.WriteLine(vbCrLf)
            objWriter2.WriteLine(vbCrLf)
            ' The PrintPage handler strips this marker when the guillotine setting is not "S". On
            ' the port route it reaches the device unchanged.
            objWriter2.WriteLine("<gui></gui>")
            objWriter2.Flush()
            ' Closed before the copy or the reader opens it, so the content is flushed and the
            ' file is not held open by the writer.
            objWriter2.Close()
            ' A blank IDE_PORTA sends the job to the spooler. A numeric value such as 2 becomes
            ' "COM2", and any other text becomes the literal name "USB".
            If _drCaixa.Item("IDE_PORTA").ToString.Trim <> String.Empty Then
                If objAUX.TestNumeroInt(_drCaixa("IDE_PORTA")) Then
                    sPortaPrinter = "COM" & _drCaixa("IDE_PORTA")
                Else
                    sPortaPrinter = "USB"
                End If
                ' The copy overwrites, so a name that is an ordinary file takes each print in turn.
                System.IO.File.Copy(sArquivo, sPortaPrinter, True)
                ' Only the port route deletes the file. On the spooler route it stays on disk
                ' until the next call for that register deletes it.
                System.IO.File.Delete(sArquivo)
            Else
                ' The reader must exist before Print, because Print raises PrintPage once per page
                ' and each page continues reading from this reader's current position.
                _ReadFileImprimir = New System.IO.StreamReader(sArquivo)
                prtDoc.PrinterSettings.Copies = 1
                prtDoc.Print()
            End If
        Catch ex As Exception
            ' Rethrows with the "Erro Imprimir" prefix and the inner message text only; the
            ' original exception is not attached.
            Throw New Exception("Erro Imprimir" & vbNewLine & ex.Message)
        Finally
            ' Runs whether Print succeeded or failed, so the file is released after the last page.
            If _ReadFileImprimir IsNot Nothing Then
                _ReadFileImprimir.Close()
                _ReadFileImprimir.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Every page call first sets defaults (Courier New 11, type "0", margin 10, guillotine "S",
    ''' lines per page -1) and passes each to objINI.VarInis against online.ini in the current
    ''' directory. The drawing below uses whatever the variables hold after those calls.
    ''' </summary>
    Private Sub prtDoc_PrintPage(sender As Object, e As PrintPageEventArgs) Handles prtDoc.PrintPage
        Dim sLinha As New String(String.Empty)
        Dim sIndArquivo As New String(String.Empty)
        Dim sPrinterFont As New String(String.Empty)
        Dim sPrinterSize As New String(String.Empty)
        Dim sTipoImpress As New String(String.Empty)
        Dim sMargemEsquerda As New String(String.Empty)
        Dim sGuilhotina As New String(String.Empty)
        Dim sLinhasPorPagina As New String(String.Empty)

        Try
            sIndArquivo = System.IO.Path.Combine(CurDir, "online.ini")

            sPrinterFont = "Courier New"
            sPrinterSize = "11"
            sTipoImpress = "0"
            sMargemEsquerda = "10"
            sGuilhotina = "S"
            sLinhasPorPagina = "-1"

            objINI.VarInis("Ticket Impressora NF", "Teste", "4", sIndArquivo, "W")
            objINI.VarInis("Ticket Impressora NF", "Font", sPrinterFont, sIndArquivo, "RW")
            objINI.VarInis("Ticket Impressora NF", "Font Size", sPrinterSize, sIndArquivo, "RW")

            ' The "Has More Page" key is deleted on every page call, not just the first.
            objINI.DelChave("Ticket Impressora NF", "Has More Page", sIndArquivo)

            objINI.VarInis("Ticket Impressora NF", "Margem Esquerda", sMargemEsquerda, sIndArquivo, "RW")
            objINI.VarInis("Ticket Impressora NF", "Aciona Guilhotina", sGuilhotina, sIndArquivo, "RW")
            objINI.VarInis("Ticket Impressora NF", "Tipo de Impressao", sTipoImpress, sIndArquivo, "RW")
            objINI.VarInis("Ticket Impressora NF", "Linhas por Pagina", sLinhasPorPagina, sIndArquivo, "RW")


            ' A size that is not numeric makes CSng throw; the Catch below shows it and the page
            ' draws nothing.
            Dim printFont As New Font(sPrinterFont, CSng(sPrinterSize))
            Dim nLinhas As Integer

            ' TryParse leaves 0 on bad input and the default "-1" parses to -1. Both are not
            ' positive, so the page height decides the line count.
            Integer.TryParse(sLinhasPorPagina, nLinhas)

            ' Only type "0" draws. Any other value draws nothing and leaves HasMorePages at its
            ' default False, so the job ends after one empty page.
            If sTipoImpress = "0" Then
                Dim i As Integer = 1
                Dim topMargin As Integer

                If nLinhas > 0 Then
                    topMargin = nLinhas
                Else
                    ' The Double quotient is rounded into an Integer, e.g. a margin height of 900
                    ' and a font height of 18 give 50.
                    topMargin = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
                End If

                Dim yPos As Single = 0
                ' A blank line goes at y 0, and text starts at 15. Each line then advances a fixed
                ' 15 units, whatever the font height.
                e.Graphics.DrawString(" " & vbNewLine, printFont, Brushes.Black, sMargemEsquerda, yPos)
                yPos = 15
                ' i starts at 1 and stops before topMargin, so a page holds at most topMargin − 1
                ' lines, e.g. 49 when topMargin is 50.
                While (i < topMargin)
                    sLinha = _ReadFileImprimir.ReadLine()
                    ' ReadLine returns Nothing at end of file, which ends the page and, below, the
                    ' job.
                    If sLinha Is Nothing Then Exit While


                    If sGuilhotina <> "S" Then
                        sLinha = sLinha.Replace("<gui></gui>", "")
                    End If

                    ' The margin string is converted implicitly to the x coordinate, so "10" draws
                    ' at x = 10.
                    e.Graphics.DrawString(sLinha, printFont, Brushes.Black, sMargemEsquerda, yPos)
                    i = i + 1
                    yPos += 15
                End While

                ' Another page is requested only when the last read returned a line and the stream
                ' is not exhausted.
                If sLinha Is Nothing OrElse _ReadFileImprimir.EndOfStream Then
                    e.HasMorePages = False
                Else
                    e.HasMorePages = True
                End If

            End If
            printFont.Dispose()
        Catch ex As Exception
            ' Shown here rather than rethrown, so errors during drawing do not reach Imprimir's
            ' Catch.
            MessageBox.Show(Me, ex.Message, "Erro prtDoc_PrintPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns what Nfce.TextoLivre returns. On any exception it shows the message, logs an
    ''' occurrence, and returns False.
    ''' </summary>
    Private Function ImpSangriaNfcE(ByVal strCaixa As TB_CAIXA, ByVal sEspecie As String, ByVal sData As String) As Boolean
        Dim sTexto As New String(String.Empty)
        Dim smsgError As New String(String.Empty)

        Try

            ImpSangriaNfcE = False

            ' Titles are centred in 45 columns and rules are 48 dashes. Segments are joined with
            ' "|", and the doubled and fivefold pipes leave empty segments between them.
            sTexto = objSTR.PadC("** NAO E DOCUMENTO FISCAL **", 45, " "c) & "||"

            ' Only "E" prints ENTRADA; any other value, blank included, prints SAIDA.
            If strCaixa.sTIPO_MOVCAIXA.ToString = "E" Then
                sTexto += objSTR.PadC("** ENTRADA **", 45, " "c) & "||"
            Else
                sTexto += objSTR.PadC("** SAIDA **", 45, " "c) & "||"
            End If
            sTexto += objSTR.PadC("-", 48, "-"c) & "|"
            sTexto += "Especie    : " & sEspecie & "|"
            ' The amount is formatted with iCasasVlr decimal places, the same setting the SAT
            ' statement uses.
            sTexto += "Valor      : " & objAUX.FormatDec(strCaixa.dVLR_MOVCAIXA, iCasasVlr, True) & "|"
            sTexto += "Data/Hora  : " & sData & "|"
            sTexto += "Caixa      : " & _drCaixa("COD_USUARIO_SISTEMA").ToString & " - " & _drCaixa("DSC_USUARIO_SISTEMA").ToString & "|"
            sTexto += "Obs        : " & strCaixa.sDSC_MOVCAIXA.ToString & "|"
            sTexto += objSTR.PadC("-", 48, "-"c) & "|||||"

            ' These Nfce members are set before each call, so the printer object carries this
            ' form, terminal and serial number into AbrirGaveta and TextoLivre.
            ImpressoraFiscal.Nfce.oTela = Me
            ImpressoraFiscal.Nfce._sTerminal = _drCaixa("COD_TERMINAL")
            ImpressoraFiscal.Nfce._sNumSerie = _drCaixa("NRO_SERIE").ToString
            ' The drawer opens only when DSC_GAVETAS, trimmed and upper-cased, equals
            ' "IMPRESSORA", and it opens before the slip prints.
            If _drCaixa("DSC_GAVETAS").ToString.Trim.ToUpper = "IMPRESSORA" Then
                ImpressoraFiscal.Nfce.AbrirGaveta()
            End If

            ImpSangriaNfcE = ImpressoraFiscal.Nfce.TextoLivre(sTexto, smsgError, _drCaixa("IDE_PORTA").ToString)


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImpSangriaNfcE", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' The log entry uses the company's billing date, the store code, type "K", the current
            ' user, and the connection of _oComando.
            Registra_Ocor("Erro na Tentativa de Gravar Informações de sangria NFCE !" & vbCrLf & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", sCodLoja, ProPublicas.sUser, _oComando.Connection)

            ImpSangriaNfcE = False
        End Try
    End Function

    ''' <summary>
    ''' Starts a date block whenever DATA differs from the previous row. If rows of one date are not
    ''' contiguous, that date's block is printed again with the same figures.
    ''' </summary>
    Private Sub ExtratoSAT(ByVal dtVenda As DataTable, ByVal dtCaixaAbFec As DataTable, ByVal sCaixa As String)
        Dim drVendas() As DataRow
        Dim nTotal_Cancelamento As Decimal = 0
        Dim nTotal_Devolucao As Decimal = 0
        Dim nTotal_Entrada As Decimal = 0
        Dim nTotal_Saida As Decimal = 0
        Dim nTotal_Venda As Decimal = 0
        Dim nTotal_Geral As Decimal = 0
        Dim nTotal_Quitacao As Decimal = 0

        Dim oPalistr As SAT.ImpressoraSat
        Dim alTexto() As String = Nothing
        Dim dtDataAnt As String = String.Empty

        Try

            ' The printer settings come from _drTerminal, not _drCaixa. The port config is the
            ' piece RetString returns at position 1 of DSC_AUXILIAR split on ";", with ";"
            ' appended.
            oPalistr = New SAT.ImpressoraSat
            oPalistr.sTerminal = _drTerminal("COD_TERMINAL").ToString.Trim
            oPalistr.sPorta = _drTerminal("IDE_PORTA").ToString.Trim
            oPalistr.sPortaCfg = objSTR.RetString(_drTerminal("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"

            'QTD de linhas inicial
            Array.Resize(alTexto, 7)

            'Montagem do cabeçalho do ticket / nota
            alTexto(0) = objSTR.PadC(drEmpresa("DSC_RAZAO_SOCIAL").ToString.Trim, 45, " "c)
            alTexto(1) = objSTR.PadC(drEmpresa("DSC_FANTASIA").ToString.Trim, 45, " "c)
            alTexto(2) = objSTR.PadC(drEmpresa("DSC_ENDERECO").ToString.Trim & ", " & drEmpresa("NRO_IMOVEL").ToString.Trim & " " & drEmpresa("DSC_COMPLEMENTO").ToString.Trim, 45, " "c)
            alTexto(3) = objSTR.PadC(drEmpresa("DSC_MUNICIPIO").ToString.Trim & "/" & drEmpresa("UF").ToString.Trim, 45, " "c)
            alTexto(4) = objSTR.PadC("CNPJ:" & drEmpresa("NRO_CNPJ").ToString.Trim & " IE:" & drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString.Trim, 45, " "c)
            alTexto(5) = objSTR.PadC("-", 45, "-"c)
            alTexto(6) = objSTR.PadC("** NAO E DOCUMENTO FISCAL **", 45, " "c)

            For i As Integer = 0 To dtVenda.Rows.Count - 1
                ' An empty dtDataAnt makes the first row always open a block and reset every total
                ' to zero.
                If dtDataAnt = String.Empty OrElse dtDataAnt <> dtVenda.Rows(i).Item("DATA") Then
                    'Inicializando as variáveis
                    nTotal_Cancelamento = 0
                    nTotal_Devolucao = 0
                    nTotal_Entrada = 0
                    nTotal_Saida = 0
                    nTotal_Venda = 0
                    nTotal_Geral = 0
                    nTotal_Quitacao = 0

                    dtDataAnt = dtVenda.Rows(i).Item("DATA")

                    'Montagem dos campos referentes a quantidade de menaguens
                    'Deve ser feito para se saber a quantidade correta de linhas no texto ao ser alocado na memória
                    Array.Resize(alTexto, alTexto.Count + 1)
                    alTexto(alTexto.Count - 1) = objSTR.PadC("******** Extrato Cx. " & sCaixa & " - " & dtDataAnt & " ********", 45, " "c)

                    drVendas = Nothing
                    ' Each Select takes all rows of this date for one payment method. The same
                    ' totals and alTexto go to every MontaExtratoSat call, and the sections appear
                    ' in this fixed order, ending with PIX.
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Cartao & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Cartao OFF Line", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.TEF & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Cartao ON Line", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Cheque & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Cheque", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Conta_Corrente & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Conta Corrente", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Convenio & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Convenio", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Crediario & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Crediario", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Dinheiro & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Dinheiro", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Outros & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "Outros", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    drVendas = Nothing
                    drVendas = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Pix & " AND DATA='" & dtDataAnt & "'")
                    MontaExtratoSat(drVendas, "PIX", nTotal_Geral, nTotal_Cancelamento, nTotal_Devolucao, nTotal_Entrada, nTotal_Saida, nTotal_Venda, nTotal_Quitacao, alTexto)

                    Array.Resize(alTexto, alTexto.Count + 1)
                    alTexto(alTexto.Count - 1) = objSTR.PadL("-", 45, "-"c)

                    ' Only positive totals get a line, so zero or negative figures are omitted,
                    ' while Total below is always printed.
                    If nTotal_Venda > 0 Then
                        Array.Resize(alTexto, alTexto.Count + 1)
                        ' Each row is 45 characters: the label dot-padded to 19, a colon, then the
                        ' value right-aligned in 25, e.g. "Vendas" plus 13 dots.
                        alTexto(alTexto.Count - 1) = objSTR.PadR("Vendas", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(nTotal_Venda, iCasasVlr, True), 25, " "c)
                    End If

                    If nTotal_Cancelamento > 0 Then
                        Array.Resize(alTexto, alTexto.Count + 1)
                        alTexto(alTexto.Count - 1) = objSTR.PadR("Cancelamentos", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(nTotal_Cancelamento, iCasasVlr, True), 25, " "c)
                    End If

                    If nTotal_Devolucao > 0 Then
                        Array.Resize(alTexto, alTexto.Count + 1)
                        alTexto(alTexto.Count - 1) = objSTR.PadR("Devolucoes", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(nTotal_Devolucao, iCasasVlr, True), 25, " "c)
                    End If

                    If nTotal_Quitacao > 0 Then
                        Array.Resize(alTexto, alTexto.Count + 1)
                        alTexto(alTexto.Count - 1) = objSTR.PadR("Quitacoes", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(nTotal_Quitacao, iCasasVlr, True), 25, " "c)
                    End If

                    If nTotal_Entrada > 0 Then
                        Array.Resize(alTexto, alTexto.Count + 1)
                        alTexto(alTexto.Count - 1) = objSTR.PadR("Entradas", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(nTotal_Entrada, iCasasVlr, True), 25, " "c)
                    End If

                    If nTotal_Saida > 0 Then
                        Array.Resize(alTexto, alTexto.Count + 1)
                        alTexto(alTexto.Count - 1) = objSTR.PadR("Saidas", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(nTotal_Saida, iCasasVlr, True), 25, " "c)
                    End If

                    ' Grows the array by two and fills both new slots: a rule and the Total line.
                    Array.Resize(alTexto, alTexto.Count + 2)
                    alTexto(alTexto.Count - 2) = objSTR.PadL("-", 45, "-"c)
                    alTexto(alTexto.Count - 1) = objSTR.PadR("Total", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(nTotal_Geral, iCasasVlr, True), 25, " "c)

                    ' Rows of dtCaixaAbFec for the same date are listed by DSC_MOVCAIXA and HORAS,
                    ' after a rule.
                    If dtCaixaAbFec.Rows.Count > 0 Then
                        drVendas = Nothing
                        drVendas = dtCaixaAbFec.Select("DATA = '" & dtDataAnt & "'")
                        If drVendas.Count > 0 Then
                            Array.Resize(alTexto, alTexto.Count + 1)
                            alTexto(alTexto.Count - 1) = objSTR.PadL("-", 45, "-"c)
                            For nCont As Integer = 0 To drVendas.Count - 1
                                Array.Resize(alTexto, alTexto.Count + 1)
                                alTexto(alTexto.Count - 1) = objSTR.PadR(drVendas(nCont)("DSC_MOVCAIXA"), 19, "."c) & ":" & objSTR.PadL(drVendas(nCont)("HORAS"), 25, " "c)
                            Next
                        End If
                    End If

                    Array.Resize(alTexto, alTexto.Count + 1)
                    alTexto(alTexto.Count - 1) = objSTR.PadL("-", 45, "-"c)
                End If
            Next
            Array.Resize(alTexto, alTexto.Count + 1)
            ' The footer is the date and time from PegaData, right-aligned in 45 columns.
            alTexto(alTexto.Count - 1) = objSTR.PadL(_oData.DToCT(PegaData), 45, " "c)

            ' The wait message is closed before printing, so the error box below is not hidden
            ' behind it.
            Call FechaShow(_oMsg)

            ' A failed SAT print is only reported; nothing is retried or returned to the caller.
            If Not SAT.TextoLivre(Me, oPalistr, alTexto) Then
                MessageBox.Show(Me, "Impressão Não Realizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Me.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ExtratoSAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
