' Prints cash-register texts by three routes. Imprimir writes the text to a file named after the
' caixa in the current directory, then either copies it onto a COM or USB device name or reads it
' back through prtDoc. In that second case the PrintPage handler draws lines from the shared
' reader _ReadFileImprimir, using layout settings from online.ini. ImpSangriaNfcE builds a
' non-fiscal slip for a cash entry or exit and hands it to ImpressoraFiscal.Nfce. ExtratoSAT
' groups sales rows by DATA, totals each group per payment method through MontaExtratoSat, and
' sends the resulting line array to ClassSAT.SAT.TextoLivre.
Imports System.Data.SqlClient
Imports System.Text
Imports Auxiliares.Publicas
Imports Auxiliares
Imports System.IO
Imports Almevik.ProPublicas
Imports Conexao.Util

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Impressão"

    'Faz impressao direto no output (via)
    Private Sub Imprimir(ByVal sCaixa As String, ByVal sTexto As String)
        Dim sPorta As New String(CChar(String.Empty), 0)
        Dim sArqImp As New String(CChar(String.Empty), 0)
        Dim oFileStream As FileStream
        Dim _stream As StreamWriter

        ' Cleared first so the Finally block only closes a reader opened during this call.
        _ReadFileImprimir = Nothing

        Try

            ' The path is the current directory plus the caixa name, so sCaixa "03" gives
            ' "...\03.txt" and each caixa reuses its own file.
            sArqImp = CurDir() & "\" & sCaixa & ".txt"

            If File.Exists(sArqImp) Then File.Delete(sArqImp)

            oFileStream = New FileStream(sArqImp, FileMode.Create)
            _stream = New StreamWriter(oFileStream, System.Text.Encoding.Default)
            ' Accents are stripped and the system default encoding is used, so a raw port receives
            ' one byte per character.
            _stream.Write(objSTR.SemAcento(sTexto))

            ' Each WriteLine of a NewLine emits two line breaks, so these four calls add eight
            ' breaks of paper feed before the marker.
            _stream.WriteLine(ControlChars.NewLine)
            _stream.WriteLine(ControlChars.NewLine)
            _stream.WriteLine(ControlChars.NewLine)
            _stream.WriteLine(ControlChars.NewLine)

            ' This marker is always the last line of the file; the port route sends it unchanged,
            ' while PrintPage removes it unless guillotine is set to "S".
            _stream.WriteLine("<gui></gui>")

            ' The writer must be closed before the file is copied or reopened for reading, or the
            ' copy or read could miss buffered text or find the file locked.
            _stream.Flush()
            _stream.Close()

            ' IDE_PORTA of the current caixa picks the route: any non-blank value sends the file
            ' to a device, and a blank one prints through prtDoc.
            If Not _drCaixa("IDE_PORTA").ToString().Trim = String.Empty Then
                ' A whole number N gives "COMN" (for example "2" gives "COM2"); any non-numeric
                ' value gives "USB".
                If Not objAUX.TestNumeroInt(CStr(_drCaixa("IDE_PORTA"))) Then
                    sPorta = "USB"
                Else
                    sPorta = "COM" & _drCaixa("IDE_PORTA")
                End If
                ' Copying the file onto the device name sends the raw text straight to the port;
                ' it overwrites, so a name that is an ordinary file takes each print in turn.
                File.Copy(sArqImp, sPorta, True)
                ' Only the device route deletes the file here; on the prtDoc route the file stays
                ' on disk until the next call for the same caixa deletes it before writing.
                File.Delete(sArqImp)
            Else
                ' The reader is stored in the shared field before Print, because PrintPage reads
                ' every page from it. Print raises PrintPage synchronously, once per page, until
                ' HasMorePages is False.
                _ReadFileImprimir = New StreamReader(sArqImp)
                prtDoc.PrinterSettings.Copies = 1
                prtDoc.Print()
            End If
        Catch ex As Exception
            ' Callers receive a plain Exception whose message is "Erro Imprimir" followed by the
            ' original message.
            Throw New Exception("Erro Imprimir" & ControlChars.NewLine & ex.Message)
        Finally
            ' Runs after all pages are drawn, or after a failure, so the print file is released in
            ' both cases.
            If Not (_ReadFileImprimir Is Nothing) Then
                _ReadFileImprimir.Close()
                _ReadFileImprimir.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs once per page, re-reading the settings each time and continuing from wherever the
    ''' shared reader stopped on the previous page.
    ''' </summary>
    Private Sub prtDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles prtDoc.PrintPage

        Dim sTexto As New String(CChar(String.Empty), 0)
        Dim sArquivo As New String(CChar(String.Empty), 0)
        Dim fNome As New String(CChar(String.Empty), 0)
        Dim sTamanho As New String(CChar(String.Empty), 0)
        Dim sEspaco As New String(CChar(String.Empty), 0)
        Dim sGuilhotina As New String(CChar(String.Empty), 0)
        Dim sTipoImp As New String(CChar(String.Empty), 0)
        Dim sQtdLinPagImp As New String(CChar(String.Empty), 0)
        Dim fFonte As Font
        Dim nTotLin As Integer
        Dim nLin As Integer
        Dim Ypos As Single
        Dim nQtdLinPagImp As Integer

        Try

            sArquivo = System.IO.Path.Combine(CurDir(), "online.ini")

            ' These values are what each setting holds before the online.ini calls below, which
            ' receive the section "Ticket Impressora NF" and the key names.
            fNome = "Courier New"
            sTamanho = "11"
            sTipoImp = "0"
            sEspaco = "10"
            sGuilhotina = "S"
            sQtdLinPagImp = "-1"

            objINI.VarInis("Ticket Impressora NF", "Teste", "4", sArquivo, "W")

            objINI.VarInis("Ticket Impressora NF", "Font", fNome, sArquivo, "RW")

            objINI.VarInis("Ticket Impressora NF", "Font Size", sTamanho, sArquivo, "RW")

            objINI.DelChave("Ticket Impressora NF", "Has More Page", sArquivo)

            objINI.VarInis("Ticket Impressora NF", "Margem Esquerda", sEspaco, sArquivo, "RW")

            objINI.VarInis("Ticket Impressora NF", "Aciona Guilhotina", sGuilhotina, sArquivo, "RW")

            objINI.VarInis("Ticket Impressora NF", "Tipo de Impressao", sTipoImp, sArquivo, "RW")

            objINI.VarInis("Ticket Impressora NF", "Linhas por Pagina", sQtdLinPagImp, sArquivo, "RW")

            ' A font size that is not numeric throws here, which ends in the message box below
            ' with nothing drawn.
            fFonte = New Font(fNome, CSng(sTamanho))

            ' A value that fails to parse leaves 0; 0 or any negative value, such as the default
            ' "-1", means the line count is derived from the page margins.
            Integer.TryParse(sQtdLinPagImp, nQtdLinPagImp)

            ' Only type "0" draws anything; any other value leaves an empty page, and since
            ' HasMorePages is never set, printing stops.
            If sTipoImp = "0" Then

                ' nLin starts at 1 and the loop runs while nLin < nTotLin, so a page holds at most
                ' nTotLin - 1 text lines; with nTotLin 50 that is 49.
                nLin = 1

                If nQtdLinPagImp > 0 Then
                    nTotLin = nQtdLinPagImp
                Else
                    ' Example: a margin height of 900 and a font height of 18 gives CInt(50.0) =
                    ' 50 lines.
                    nTotLin = CInt(e.MarginBounds.Height / (fFonte.GetHeight(e.Graphics)))
                End If

                Ypos = 0

                ' A blank line is drawn at the top; sEspaco is converted to the X coordinate, so
                ' "10" starts the text at X = 10.
                e.Graphics.DrawString(" " & ControlChars.NewLine, fFonte, Brushes.Black, sEspaco, Ypos)

                ' Text lines advance by a fixed 15 units, whatever the font height used to derive
                ' nTotLin.
                Ypos = 15

                While nLin < nTotLin
                    sTexto = _ReadFileImprimir.ReadLine()

                    ' Reading stops only when ReadLine returns Nothing, so the last line of the
                    ' file is drawn too. For files written by Imprimir that last line is the
                    ' "<gui></gui>" marker.
                    If sTexto Is Nothing Then
                        Exit While
                    End If

                    ' The marker is stripped only when guillotine is not "S"; otherwise it is
                    ' drawn as visible text.
                    If sGuilhotina <> "S" Then
                        sTexto = sTexto.Replace("<gui></gui>", "")
                    End If

                    e.Graphics.DrawString(sTexto, fFonte, Brushes.Black, sEspaco, Ypos)

                    nLin = nLin + 1
                    Ypos = Ypos + 15

                End While

                ' Another page is requested only when the last read returned a line and more text
                ' remains. A file that ends exactly at the page limit therefore gets no empty
                ' extra page.
                If sTexto Is Nothing OrElse _ReadFileImprimir.EndOfStream Then
                    e.HasMorePages = False
                Else
                    e.HasMorePages = True
                End If
            End If
        Catch ex As Exception
            ' Errors are shown rather than rethrown; HasMorePages then stays False, so the print
            ' job ends after this page.
            MessageBox.Show(Me, ex.Message, "Erro prtDoc_PrintPage", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The check matters because an exception before the font is created leaves fFonte as
            ' Nothing.
            If fFonte IsNot Nothing Then fFonte.Dispose()
        End Try

    End Sub

    Private Function ImpSangriaNfcE(ByVal strCaixa As Almevik.ClassEstrutura.TB_CAIXA, ByVal sEspecie As String, ByVal sData As String) As Boolean
        Dim sTefImp As New String(CChar(String.Empty), 0)
        Dim sRetImp As New String(CChar(String.Empty), 0)

        Try

            ' Returns False unless Nfce.TextoLivre reports success; exceptions are shown, logged
            ' through Registra_Ocor and also give False.
            ImpSangriaNfcE = False

            ' Headings are centred to 45 columns and followed by "||". Each field line ends in
            ' "|", and the slip closes with a 48-dash rule and five "|".
            sTefImp = objSTR.PadC("** NAO E DOCUMENTO FISCAL **", 45, " "c) & "||"

            ' Type "E" prints ENTRADA; any other type prints SAIDA.
            If strCaixa.sTIPO_MOVCAIXA.ToString = "E" Then
                sTefImp = sTefImp & objSTR.PadC("** ENTRADA **", 45, " "c) & "||"
            Else
                sTefImp = sTefImp & objSTR.PadC("** SAIDA **", 45, " "c) & "||"
            End If

            sTefImp = sTefImp & objSTR.PadC("-", 48, "-"c) & "|"
            sTefImp = sTefImp & "Especie    : " & sEspecie & "|"
            ' The value is formatted with iCasasVlr decimal places.
            sTefImp = sTefImp & "Valor      : " & objAUX.FormatDec(CStr(strCaixa.dVLR_MOVCAIXA), iCasasVlr, True) & "|"
            sTefImp = sTefImp & "Data/Hora  : " & sData & "|"


            sTefImp = sTefImp & "Caixa      : " & _drCaixa("COD_USUARIO_SISTEMA").ToString() & " - " & _drCaixa("DSC_USUARIO_SISTEMA").ToString() & "|"

            sTefImp = sTefImp & "Obs        : " & strCaixa.sDSC_MOVCAIXA.ToString() & "|"

            sTefImp = sTefImp & objSTR.PadC("-", 48, "-"c) & "|||||"

            ' These shared Nfce fields are set before the drawer and text calls, which run against
            ' whatever they hold at that point.
            ImpressoraFiscal.Nfce.oTela = Me

            ImpressoraFiscal.Nfce._sTerminal = _drCaixa("COD_TERMINAL")
            ImpressoraFiscal.Nfce._sNumSerie = _drCaixa("NRO_SERIE").ToString()

            ' The drawer opens before the text is sent, and only when DSC_GAVETAS equals
            ' "IMPRESSORA" after trimming and upper-casing.
            If _drCaixa("DSC_GAVETAS").ToString.Trim.ToUpper = "IMPRESSORA" Then
                ImpressoraFiscal.Nfce.AbrirGaveta()
            End If

            ImpSangriaNfcE = ImpressoraFiscal.Nfce.TextoLivre(sTefImp, sRetImp, _drCaixa("IDE_PORTA").ToString())

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImpSangriaNfcE", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Registra_Ocor("Erro na Tentativa de Gravar Informações de sangria NFCE !" & ControlChars.NewLine & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", sCodLoja, ProPublicas.sUser, _oComando.Connection)
            ImpSangriaNfcE = False
        Finally

        End Try


    End Function

    ''' <summary>
    ''' Here sPorta holds the current DATA value, not a port. Rows with the same DATA are expected
    ''' to be adjacent; a DATA value that reappears after another one starts a second block holding
    ''' the same filtered rows.
    ''' </summary>
    Private Sub ExtratoSAT(ByVal dtVenda As DataTable, ByVal dtCaixaAbFec As DataTable, ByVal sCaixa As String)
        Dim drAux() As DataRow
        Dim nTotLinhaSat As Decimal = 0.0
        Dim nTotCancSat As Decimal = 0.0
        Dim nTotDevSat As Decimal = 0.0
        Dim nTotEntSat As Decimal = 0.0
        Dim nTotSaidSat As Decimal = 0.0
        Dim nTotVenda As Decimal = 0.0
        Dim nTotQuit As Decimal = 0.0
        Dim impSAT As ClassSAT.SAT.ImpressoraSat
        Dim sTextoImpSAT() As String = Nothing

        Dim sPorta As String = String.Empty

        Try

            impSAT = New ClassSAT.SAT.ImpressoraSat
            impSAT.sTerminal = _drTerminal("COD_TERMINAL").ToString().Trim()
            impSAT.sPorta = _drTerminal("IDE_PORTA").ToString().Trim()
            ' Built from DSC_AUXILIAR by objSTR.RetString with ";" and 1, then a ";" is appended.
            impSAT.sPortaCfg = objSTR.RetString(_drTerminal("DSC_AUXILIAR").ToString().Trim(), ";", 1) & ";"

            ' A fixed seven-line header from drEmpresa, indexes 0 to 6, each line centred to 45
            ' columns.
            ReDim Preserve sTextoImpSAT(0 To 6)
            sTextoImpSAT(0) = objSTR.PadC(drEmpresa("DSC_RAZAO_SOCIAL").ToString().Trim(), 45, " "c)
            sTextoImpSAT(1) = objSTR.PadC(drEmpresa("DSC_FANTASIA").ToString().Trim(), 45, " "c)
            sTextoImpSAT(2) = objSTR.PadC(drEmpresa("DSC_ENDERECO").ToString().Trim() & ", " & drEmpresa("NRO_IMOVEL").ToString().Trim() & " " & drEmpresa("DSC_COMPLEMENTO").ToString().Trim(), 45, " "c)
            sTextoImpSAT(3) = objSTR.PadC(drEmpresa("DSC_MUNICIPIO").ToString().Trim() & "/" & drEmpresa("UF").ToString().Trim(), 45, " "c)
            sTextoImpSAT(4) = objSTR.PadC("CNPJ:" + drEmpresa("NRO_CNPJ").ToString().Trim() + " IE:" & drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString().Trim(), 45, " "c)
            sTextoImpSAT(5) = objSTR.PadC("-", 45, "-"c)
            sTextoImpSAT(6) = objSTR.PadC("** NAO E DOCUMENTO FISCAL **", 45, " "c)

            For i As Integer = 0 To dtVenda.Rows.Count - 1

                ' A new DATA value resets every total and starts a block that covers all rows for
                ' that DATA.
                If sPorta = String.Empty OrElse sPorta <> dtVenda.Rows(i)("DATA") Then

                    nTotVenda = 0.0
                    nTotCancSat = 0.0
                    nTotEntSat = 0.0
                    nTotDevSat = 0.0
                    nTotSaidSat = 0.0
                    nTotQuit = 0.0
                    nTotLinhaSat = 0.0

                    sPorta = CStr(dtVenda.Rows(i)("DATA"))

                    ' ReDim Preserve to Count grows the array by one, and Count - 1 is the new
                    ' slot; for example, 7 lines become 8 and index 7 is written.
                    ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                    sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadC("******** Extrato Cx. " & sCaixa & " - " & sPorta & " ********", 45, " "c)

                    'Filtra o que foi vendido 
                    drAux = Nothing
                    ' Each payment method is filtered separately and passed to MontaExtratoSat
                    ' with the running totals and the array. The totals printed below are whatever
                    ' they hold after all eight calls.
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Cartao & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Cartao OFF Line", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    drAux = Nothing
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.TEF & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Cartao ON Line", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    drAux = Nothing
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Cheque & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Cheque", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    drAux = Nothing
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Conta_Corrente & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Conta Corrente", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    drAux = Nothing
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Convenio & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Convenio", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    drAux = Nothing
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Crediario & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Crediario", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    drAux = Nothing
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Dinheiro & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Dinheiro", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    drAux = Nothing
                    drAux = dtVenda.Select("COD_MEIO_PAGAMENTO=" & MeioPagamento.Outros & " AND DATA='" & sPorta & "'")
                    MontaExtratoSat(drAux, "Outros", nTotLinhaSat, nTotCancSat, nTotDevSat, nTotEntSat, nTotSaidSat, nTotVenda, nTotQuit, sTextoImpSAT)

                    ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                    sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadL("-", 45, "-"c)

                    ' A total line appears only when its value is above zero. Each line is the
                    ' label padded with dots to 19, a colon, and the value right-aligned in 25,
                    ' which makes 45 columns.
                    If nTotVenda > 0 Then
                        ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                        sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR("Vendas", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(CStr(nTotVenda), iCasasVlr, True), 25, " "c)
                    End If

                    If nTotCancSat > 0 Then
                        ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                        sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR("Cancelamentos", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(CStr(nTotCancSat), iCasasVlr, True), 25, " "c)
                    End If

                    If nTotDevSat > 0 Then
                        ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                        sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR("Devolucoes", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(CStr(nTotDevSat), iCasasVlr, True), 25, " "c)
                    End If

                    If nTotQuit > 0 Then
                        ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                        sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR("Quitacoes", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(CStr(nTotQuit), iCasasVlr, True), 25, " "c)
                    End If

                    If nTotEntSat > 0 Then
                        ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                        sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR("Entradas", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(CStr(nTotEntSat), iCasasVlr, True), 25, " "c)
                    End If

                    If nTotSaidSat > 0 Then
                        ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                        sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR("Saidas", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(CStr(nTotSaidSat), iCasasVlr, True), 25, " "c)
                    End If

                    ' Grows by two so that the rule and the Total line, which is always printed,
                    ' fill the last two slots.
                    ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count + 1)
                    sTextoImpSAT(sTextoImpSAT.Count - 2) = objSTR.PadL("-", 45, "-"c)
                    sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR("Total", 19, "."c) & ":" & objSTR.PadL(objAUX.FormatDec(CStr(nTotLinhaSat), iCasasVlr, True), 25, " "c)

                    ' Any opening or closing entries with the same DATA follow the totals, each
                    ' showing its description and HORAS.
                    If dtCaixaAbFec.Rows.Count > 0 Then
                        drAux = Nothing
                        drAux = dtCaixaAbFec.Select("DATA = '" & sPorta & "'")

                        If drAux.Count > 0 Then

                            ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                            sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadL("-", 45, "-"c)

                            For iCont2 As Integer = 0 To drAux.Count - 1
                                With drAux(iCont2)
                                    ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                                    sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadR(CStr(.Item("DSC_MOVCAIXA")), 19, "."c) & ":" & objSTR.PadL(CStr(.Item("HORAS")), 25, " "c)
                                End With
                            Next

                        End If
                    End If

                    ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
                    sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadL("-", 45, "-"c)

                End If

            Next

            ' The final line holds the current date and time, right-aligned to 45 columns.
            ReDim Preserve sTextoImpSAT(0 To sTextoImpSAT.Count)
            sTextoImpSAT(sTextoImpSAT.Count - 1) = objSTR.PadL(_oData.DToCT(PegaData()), 45, " "c)

            ' The progress message is closed before the SAT print starts; the form is re-enabled
            ' on both the success and the error path.
            Auxiliar.FechaShow(_oMsg)

            ' A failed SAT print is only reported to the user; nothing is retried or logged.
            If Not ClassSAT.SAT.TextoLivre(Me, impSAT, sTextoImpSAT) Then
                MessageBox.Show(Me, "Impressão Não Realizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Me.Enabled = True

        Catch ex As Exception
            Auxiliar.FechaShow(_oMsg)
            Me.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro ExtratoSAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region


End Class
