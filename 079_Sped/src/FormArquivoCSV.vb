' Reconciles invoices from a chosen CSV file against the invoices read from the database for a
' date range, and reports the differences. The caller fills the public date, supplier and flag
' fields and then shows the form; Load checks the dates and prepares a folder named sped under the
' current directory. Picking a file runs Iniciar, which reads the file (LerArquivo), reads the
' database (LerBase) and passes both results to Conciliar. Each reader returns an NFe list and an
' NFCe list (model 65), each sorted by Serie, date-time and COO. Conciliar tracks each match in
' the records' Situacao field, runs cancellation SQL for NFCe records the file shows as not
' authorized, and writes a divergence CSV; the form closes with OK only when nothing diverges.
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports Auxiliares
Imports ClassArquivos
Imports Conexao


Public Class FormArquivoCSV
    ''' <summary>
    ''' Inputs set by the caller before the form is shown. The two dates go through objDATA.SToD and
    ''' SToC and into the database query, and Load cancels the form when either is blank after
    ''' trimming. sForne and bHomol are passed unchanged to Comandos_ICMS_IPI.RegC100.
    ''' </summary>
    Public sDataInicial As String,
           sDataFinal As String,
           sForne As String,
           bHomol As Boolean

    ''' <summary>
    ''' Records read from the selected file and from the database. Both are replaced on each run,
    ''' and Sair(False) and each new file selection clear oDadosArquivo.
    ''' </summary>
    Dim oDadosArquivo As DadosArquivo,
        oDadosArquivoBase As DadosArquivo
    ''' <summary>
    ''' Set on the first activation, once the UI-state messages are sent and the file button has
    ''' focus; later activations only bring the form back to the front.
    ''' </summary>
    Dim bShow As Boolean
    ''' <summary>
    ''' Folder named sped under the current directory, set in Load. It is both the file dialog's
    ''' starting folder and the place where divergence reports are written.
    ''' </summary>
    Dim sPathSPED As String

    ''' <summary>
    ''' Fixes the window's look: no icon, no maximize, a fixed border, no taskbar entry, and a
    ''' read-only file box that blends into the form background. The log uses Courier New so the
    ''' timestamped lines line up in columns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.ControlBox = True
        Me.ShowIcon = False
        Me.MinimizeBox = True
        Me.MaximizeBox = False
        Me.Text = "Selecione o Arquivo"
        Me.ShowInTaskbar = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Me.TextBoxArquivo.BackColor = Me.BackColor
        Me.TextBoxArquivo.ForeColor = System.Drawing.Color.Maroon
        Me.TextBoxArquivo.ReadOnly = True
        Me.RichTextBoxList.BackColor = Color.White
        Me.RichTextBoxList.ReadOnly = True
        Me.RichTextBoxList.Font = New Font("Courier New", 8, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Intercepts the system minimize command: instead of minimizing this window, it calls
    ''' objAUX.MostrarDesktop and returns without passing the message on. Every other message,
    ''' including the other system commands, reaches the base handler.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_MINIMIZE As Integer = &HF020
        Dim WPARAM As Integer

        Select Case m.Msg
            Case WM_SYSCOMMAND
                ' The system command code arrives in WParam and is compared as a whole value
                ' against SC_MINIMIZE.
                WPARAM = m.WParam.ToInt32()
                Select Case WPARAM
                    Case SC_MINIMIZE
                        objAUX.MostrarDesktop()
                        ' Returning here keeps MyBase.WndProc from seeing the message, so the
                        ' window itself is not minimized by this command.
                        Exit Sub
                    Case Else

                End Select
                Exit Select
            Case Else

        End Select

        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Adds the CS_NOCLOSE class style, which disables the Close item on the window menu and the
    ''' title-bar close button. The form is then left through the F9 button, the F9 key or a
    ''' successful reconciliation.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Const CS_NOCLOSE As Integer = &H200
            Dim oCP As CreateParams = MyBase.CreateParams
            oCP.ClassStyle = oCP.ClassStyle Or CS_NOCLOSE
            Return oCP
        End Get
    End Property

    ''' <summary>
    ''' Cancels the dialog. The button is disabled before Sair runs, so a second click or F9 press
    ''' while closing does nothing; it is enabled again only if an exception occurs.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Sair(False)
            End If
        Catch ex As Exception
            Me.F9Button.Enabled = True
            MessageBox.Show(Me, "F9Button_Click:" & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick the CSV file and runs the whole reconciliation on it. Both buttons stay
    ''' disabled while it runs and are enabled again in Finally, which also runs when the file
    ''' dialog is cancelled.
    ''' </summary>
    Private Sub ButtonArquivo_Click(sender As Object, e As EventArgs) Handles ButtonArquivo.Click
        ButtonArquivo.Enabled = False
        F9Button.Enabled = False
        Try
            Me.RichTextBoxList.Clear()
            oDadosArquivo = Nothing
            OpenFileDialog1.Title = "Selecione o Arquivo"
            ' The CSV filter and title are set only in Migrate mode. Otherwise the dialog keeps
            ' its designer settings, and Iniciar later finds no integration code and reads
            ' nothing.
            If Me.RadioButtonMigrate.Checked Then
                OpenFileDialog1.Title = "Arquivo Migrate"
                OpenFileDialog1.Filter = "Arquivo Migrate CSV|*.csv"
                OpenFileDialog1.FilterIndex = 0
            End If
            OpenFileDialog1.RestoreDirectory = True
            OpenFileDialog1.AddExtension = False
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Multiselect = False
            ' Starts in the sped folder prepared by Load, where earlier divergence reports are
            ' also kept.
            OpenFileDialog1.InitialDirectory = sPathSPED
            OpenFileDialog1.FileName = ""
            If OpenFileDialog1.ShowDialog(Me) = DialogResult.Cancel OrElse OpenFileDialog1.FileName = String.Empty Then
                Exit Sub
            End If
            TextBoxArquivo.Text = OpenFileDialog1.FileName : TextBoxArquivo.Refresh()
            ' Closes with OK only when Iniciar reports a clean reconciliation. After divergences
            ' or errors the form stays open so another file can be tried.
            If Iniciar() Then
                Sair(True)
            End If
        Catch ex As Exception
            MessageBox.Show("ButtonArquivo_Click:" & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ButtonArquivo.Enabled = True
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Matches each database record against the file, separately for NFe and NFCe, and records the
    ''' outcome in Situacao. Database records start as N and become L when found in the file.
    ''' Matched file records become C (SEFAZ code 101), A (100 or 150) or X (any other code), and
    ''' file records never matched stay N. These states drive three report sections and, for NFCe,
    ''' the cancellation SQL. Both arguments must be non-null; exceptions are rethrown to Iniciar
    ''' after the progress window is closed.
    ''' </summary>
    Public Function Conciliar(ByRef opDadosArquivo As DadosArquivo, ByRef opDadosArquivoBase As DadosArquivo) As Boolean
        Dim Result As Boolean = False
        Dim oFrmAlert As FrmShowAlert = Nothing
        Try

            DisplayList("Aguarde, Conciliando as Informações...", True, "N")
            ' The same oFrmAlert is passed to every IniciaShow call in this method and is closed
            ' in Finally by FechaShowAndNull.
            Auxiliar.IniciaShow(oFrmAlert, "Aguarde, Conciliando as Informações...", Me, 0, True)

            ' nCont counts items across both loops for the progress text. nTotal is the number of
            ' database records in both lists; the file's own record count is not part of it.
            Dim nCont As Integer = 0
            Dim nTotal As Integer = 0

            If Not opDadosArquivoBase.oNFes Is Nothing Then
                nTotal += opDadosArquivoBase.oNFes.Count
            End If

            If Not opDadosArquivoBase.oNFCes Is Nothing Then
                nTotal += opDadosArquivoBase.oNFCes.Count
            End If

            ' With no database records there is nothing to match, so no report is written and the
            ' result stays False.
            If nTotal > 0 Then

                ' sBuilder collects semicolon-separated report rows in this column order: label,
                ' model, date, Serie, COO, KValorVenda, Valor, access key, SEFAZ code and SEFAZ
                ' message. sBuilderDelt collects the SQL to run against the database.
                Dim sBuilder As StringBuilder,
                    sBuilderDelt As StringBuilder

                sBuilder = New StringBuilder()
                sBuilderDelt = New StringBuilder()

                'NOTA FISCAL
                If Not opDadosArquivoBase.oNFes Is Nothing Then

                    ' Creating an empty list when the file had no NFe lets the matching run; every
                    ' database NFe then stays N and lands in the not-found section.
                    If opDadosArquivo.oNFes Is Nothing Then opDadosArquivo.oNFes = New List(Of NFes)()

                    For Each oItemBase As NFes In opDadosArquivoBase.oNFes
                        ' Progress is refreshed every 100 items and on the last one, so the window
                        ' repaints without being redrawn for every record.
                        If (nCont Mod 100) = 0 OrElse (nCont >= (opDadosArquivoBase.oNFes.Count - 1)) Then
                            Auxiliar.IniciaShow(oFrmAlert, "Conciliando NFe !" & vbCrLf & (nCont + 1).ToString & " / " & nTotal.ToString, Me, 0, True)
                        End If
                        Dim oItem As NFes = Nothing
                        ' Invoices are matched on Serie and COO only; model, date and access key
                        ' are not compared. When the file holds the same pair twice, an authorized
                        ' or cancelled record is taken before a rejected attempt.
                        Dim nIndex As Integer = IndiceNoArquivo(opDadosArquivo.oNFes, oItemBase)
                        If nIndex > -1 Then
                            ' Marking the database record L keeps it out of the not-found section
                            ' below. A file record can be matched by several database records, and
                            ' each match reclassifies it again.
                            oItemBase.Situacao = "L"
                            oItem = opDadosArquivo.oNFes.Item(nIndex)
                        End If
                        If Not oItem Is Nothing Then
                            ' Only a matched file record is reclassified. A file record never
                            ' matched keeps the N it got in LerArquivo, which is what the later
                            ' sections test.
                            If oItem.SefazCodigo = "101" Then
                                oItem.Situacao = "C"
                            ElseIf oItem.SefazCodigo = "100" OrElse oItem.SefazCodigo = "150" Then
                                oItem.Situacao = "A"
                            Else
                                oItem.Situacao = "X"
                            End If
                            'VALOR TOTAL
                            If oItem.Situacao = "A" Then
                                ' Values are compared as text after FormatDec to two decimals, so
                                ' only their two-decimal forms matter. For example, a database
                                ' value of 12.50 against a file value of 12.40 stores 12.50 in the
                                ' file record's KValorVenda. It then writes a Valor row carrying
                                ' 12.50 followed by 12.40.
                                If Auxiliares.Publicas.objAUX.FormatDec(oItemBase.Valor.ToString, 2, True) <> Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) Then
                                    oItem.KValorVenda = oItemBase.Valor
                                    sBuilder.AppendLine("Valor" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & ";" & ";")
                                End If
                            End If
                        End If
                        nCont += 1
                    Next

                    'POSSIVEL CANCELAMENTO (ARQUIVO - BASE)
                    Dim oLista As List(Of NFes) = opDadosArquivo.oNFes.FindAll(Function(oItem1) (oItem1.Situacao <> "A" AndAlso oItem1.Situacao <> "N"))
                    sBuilderDelt.Clear()
                    If Not oLista Is Nothing AndAlso oLista.Count > 0 Then
                        For Each oItem As NFes In oLista
                            sBuilderDelt.AppendLine(MontaSQLCommandNFe(oItem)) : sBuilder.AppendLine("Cancelar" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & oItem.SefazCodigo & ";" & oItem.SefazMensagem & ";")
                        Next
                        ' This check skips ExecNoQuery when the collected SQL holds nothing but
                        ' line breaks, as happens when every command built for the list is empty.
                        If sBuilderDelt.ToString.Replace(vbCrLf, "") <> "" Then
                            ExecNoQuery(sBuilderDelt.ToString)
                        End If
                    End If

                    'POSSIVEL AUTORIZADO (BASE)
                    oLista = opDadosArquivo.oNFes.FindAll(Function(oItem1) (oItem1.Situacao = "N" AndAlso (oItem1.SefazCodigo = "100" OrElse oItem1.SefazCodigo = "150")))
                    If Not oLista Is Nothing AndAlso oLista.Count > 0 Then
                        For Each oItem As NFes In oLista
                            sBuilder.AppendLine("INCLUIR NO BANCO" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & oItem.SefazCodigo & ";" & oItem.SefazMensagem & ";")
                        Next
                    End If

                    'NAO LOCALIZADO NO ARQUIVO (BASE)
                    oLista = opDadosArquivoBase.oNFes.FindAll(Function(oItem1) (oItem1.Situacao = "N"))
                    If Not oLista Is Nothing AndAlso oLista.Count > 0 Then
                        For Each oItem As NFes In oLista
                            sBuilder.AppendLine("Nao Localizado (ARQUIVO)" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & ";" & ";")
                        Next
                    End If

                End If

                'NOTA FISCAL ELETRONICA DE CONSUMIDOR
                If Not opDadosArquivoBase.oNFCes Is Nothing Then

                    ' Same procedure as the NFe block, applied to the model 65 records, except
                    ' that here the cancellation section also changes the database.
                    If opDadosArquivo.oNFCes Is Nothing Then opDadosArquivo.oNFCes = New List(Of NFes)()

                    For Each oItemBase As NFes In opDadosArquivoBase.oNFCes
                        If (nCont Mod 100) = 0 OrElse (nCont >= (opDadosArquivoBase.oNFCes.Count - 1)) Then
                            Auxiliar.IniciaShow(oFrmAlert, "Conciliando NFCe !" & vbCrLf & (nCont + 1).ToString & " / " & nTotal.ToString, Me, 0, True)
                        End If
                        Dim oItem As NFes = Nothing
                        Dim nIndex As Integer = IndiceNoArquivo(opDadosArquivo.oNFCes, oItemBase)
                        If nIndex > -1 Then
                            oItemBase.Situacao = "L"
                            oItem = opDadosArquivo.oNFCes.Item(nIndex)
                        End If
                        If Not oItem Is Nothing Then
                            If oItem.SefazCodigo = "101" Then
                                oItem.Situacao = "C"
                            ElseIf oItem.SefazCodigo = "100" OrElse oItem.SefazCodigo = "150" Then
                                oItem.Situacao = "A"
                            Else
                                oItem.Situacao = "X"
                            End If
                            'VALOR TOTAL
                            If oItem.Situacao = "A" Then
                                If Auxiliares.Publicas.objAUX.FormatDec(oItemBase.Valor.ToString, 2, True) <> Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) Then
                                    oItem.KValorVenda = oItemBase.Valor
                                    sBuilder.AppendLine("Valor" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & ";" & ";")
                                End If
                            End If
                        End If
                        nCont += 1
                    Next

                    'POSSIVEL CANCELAMENTO (ARQUIVO - BASE)
                    Dim oLista As List(Of NFes) = opDadosArquivo.oNFCes.FindAll(Function(oItem1) (oItem1.Situacao <> "A" AndAlso oItem1.Situacao <> "N"))
                    sBuilderDelt.Clear()
                    If Not oLista Is Nothing AndAlso oLista.Count > 0 Then
                        ' The variables used by every MontaSQLCommandNFCe block are declared once,
                        ' ahead of all the blocks. The whole text is sent as a single batch, and
                        ' declaring the same variable twice in one T-SQL batch is an error.
                        sBuilderDelt.AppendLine(" declare @dtahravenda varchar(30) ")
                        sBuilderDelt.AppendLine(" declare @nrovenda varchar(30) ")
                        sBuilderDelt.AppendLine(" ")
                        For Each oItem As NFes In oLista
                            ' Each block looks up the sale by day, COO and Serie and marks it
                            ' cancelled; the report row here uses the label Cancelado, while the
                            ' NFe block uses Cancelar.
                            sBuilderDelt.AppendLine(MontaSQLCommandNFCe(oItem)) : sBuilder.AppendLine("Cancelado" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & oItem.SefazCodigo & ";" & oItem.SefazMensagem & ";")
                        Next

                        If sBuilderDelt.ToString.Replace(vbCrLf, "") <> "" Then
                            ' Runs all NFCe cancellation blocks in one call. A failure is raised
                            ' through ExecNoQuery and ends the reconciliation with an error.
                            ExecNoQuery(sBuilderDelt.ToString)
                        End If
                    End If

                    'POSSIVEL AUTORIZADO (BASE)
                    oLista = opDadosArquivo.oNFCes.FindAll(Function(oItem1) (oItem1.Situacao = "N" AndAlso (oItem1.SefazCodigo = "100" OrElse oItem1.SefazCodigo = "150")))
                    If Not oLista Is Nothing AndAlso oLista.Count > 0 Then
                        For Each oItem As NFes In oLista
                            sBuilder.AppendLine("INCLUIR NO BANCO" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & oItem.SefazCodigo & ";" & oItem.SefazMensagem & ";")
                        Next
                    End If

                    'NAO LOCALIZADO NO ARQUIVO (BASE)
                    oLista = opDadosArquivoBase.oNFCes.FindAll(Function(oItem1) (oItem1.Situacao = "N"))
                    If Not oLista Is Nothing AndAlso oLista.Count > 0 Then
                        For Each oItem As NFes In oLista
                            sBuilder.AppendLine("Nao Localizado (ARQUIVO)" & ";" & oItem.Modelo & ";" & objDATA.DToST(oItem.DataHora, False) & ";" & oItem.Serie.ToString & ";" & oItem.COO.ToString & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.KValorVenda.ToString, 2, True) & ";" & Auxiliares.Publicas.objAUX.FormatDec(oItem.Valor.ToString, 2, True) & ";" & oItem.Chave & ";" & ";" & ";")
                        Next
                    End If

                End If

                ' Any report row at all, from any section of either model, counts as a divergence
                ' and leaves the result False.
                If sBuilder.ToString.Trim <> "" Then
                    DisplayList("** Encontrado Divergências nos Dados !", True, "N")
                    Dim sFileName As String = "critica_sped_" & objDATA.TimeStamp(0) & ".csv"
                    ' The report goes into the sped folder under a name built from
                    ' objDATA.TimeStamp(0).
                    IO.File.WriteAllText(System.IO.Path.Combine(sPathSPED, sFileName), sBuilder.ToString)
                    ' Explorer is started with /select and the quoted report path, which opens the
                    ' folder with the new file highlighted.
                    Dim prc As Process = New Process
                    prc.StartInfo.UseShellExecute = True
                    prc.StartInfo.FileName = "explorer"
                    prc.StartInfo.Arguments = "/select," & objSTR.QuotedStr(System.IO.Path.Combine(sPathSPED, sFileName), False)
                    prc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    prc.Start()
                    ' runs a process to run the explorer..
                Else
                    DisplayList("Dados Validados com Sucesso !", True, "N")
                    ' The progress window is closed before the message box so it does not cover
                    ' the box.
                    Auxiliar.FechaShowAndNull(oFrmAlert)
                    MessageBox.Show(Me, "Dados Validados com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Result = True
                End If

            Else
                DisplayList("Sem Informações da Base para Conciliação !", True, "N")
            End If
        Catch ex As Exception
            Result = False
            ' Rethrows so that Iniciar shows the error; Finally still closes the progress window.
            Throw
        Finally
            Auxiliar.FechaShowAndNull(oFrmAlert)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Writes a log line at the top of the list, so the newest entry comes first, optionally
    ''' prefixed with the current time. With sFuncao "M", the first line is replaced instead: for
    ''' the message c, a text of b, line feed, a, line feed becomes c, line feed, a, line feed. If
    ''' the text has no line feed yet, "M" falls back to inserting. Refresh and DoEvents let the log
    ''' repaint during the long loops that call it.
    ''' </summary>
    Public Sub DisplayList(ByVal sMsg As String, ByVal bHora As Boolean, ByVal sFuncao As String)
        Dim iPos As Integer = -1
        If sFuncao = "M" Then
            iPos = RichTextBoxList.Text.IndexOf(vbLf)
            If iPos > -1 Then
                RichTextBoxList.Text = (If(bHora, DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " ", "") & sMsg & vbLf & RichTextBoxList.Text.Substring(iPos + 1))
            End If
        End If
        If iPos < 0 Then
            RichTextBoxList.Text = (If(bHora, DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " ", "") & sMsg & vbLf & RichTextBoxList.Text)
        End If
        RichTextBoxList.Refresh() : Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs a statement batch that returns no rows on the shared GenericCommand.GenericConnection.
    ''' Any failure is raised as a new exception whose message starts with ExecNoQuery, so the
    ''' caller's message box names the step; the original exception is not attached to it.
    ''' </summary>
    Public Sub ExecNoQuery(ByVal sSQL As String)
        Dim oCmd As New GenericCommand(),
            oSql As New ADOSeven.GenericSql()
        Try
            oCmd.Connection = Conexao.GenericCommand.GenericConnection
            oCmd.CommandText = sSQL
            oSql.GenericExecSqlNonQuery(oCmd, True, False, False, False)
        Catch ex As Exception
            Throw New Exception("ExecNoQuery: " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On the first activation, sends WM_UPDATEUISTATE to each combo box, button, check box, panel
    ''' and radio button placed directly on the form, then focuses the file button. If no control is
    ''' active yet, the flag is reset so the next activation tries again. Later activations bring
    ''' the form to the front when it is visible but not focused.
    ''' </summary>
    Private Sub FormArquivoCSV_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Const WM_UPDATEUISTATE As UInteger = &H128UI
        If Not bShow Then
            bShow = True

            For Each C As Control In Me.Controls
                If (TypeOf C Is ComboBox OrElse TypeOf C Is Button OrElse TypeOf C Is CheckBox OrElse TypeOf C Is Panel OrElse TypeOf C Is RadioButton) Then
                    clsWin32.SendMessage(C.Handle, WM_UPDATEUISTATE, clsWin32.MakeParam(2, 1), 0)
                End If
            Next
            If Me.ActiveControl Is Nothing Then
                bShow = False
                Exit Sub
            End If
            ButtonArquivo.Focus() : ButtonArquivo.Select()
        Else
            If Not Me.Focused AndAlso Me.Visible Then
                Me.Activate()
                Me.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the caller's dates and prepares the sped folder. Blank dates set DialogResult to
    ''' Cancel, but the rest of Load still runs.
    ''' </summary>
    Private Sub FormArquivoCSV_Load(ByVal sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            Me.bShow = False
            sDataInicial = If(sDataInicial, "").Trim
            sDataFinal = If(sDataFinal, "").Trim
            If sDataInicial = "" OrElse sDataFinal = "" Then
                Sair(False)
            End If
            oDadosArquivo = Nothing
            oDadosArquivoBase = Nothing
            sPathSPED = ""
            Me.RichTextBoxList.Clear()
            sPathSPED = "sped"
            Try
                ' The folder sits under the current directory, so its location depends on where
                ' the program was started.
                sPathSPED = System.IO.Path.Combine(CurDir(), sPathSPED)
                If Not Directory.Exists(sPathSPED) Then Directory.CreateDirectory(sPathSPED)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MessageBox.Show(Me, "FormArquivoCSV_Load:" & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the reconciliation for the chosen file: it reads the file for the date range, then the
    ''' database, then compares them. It returns True only when Conciliar found no divergence. A
    ''' file with no usable records, or no usable database records, stops the run early with False.
    ''' Errors from any step are shown here and also give False. FIM is logged whenever anything has
    ''' been written to the log.
    ''' </summary>
    Private Function Iniciar() As Boolean
        Dim Result As Boolean = False
        Dim sNomeArq As String = ""
        Try
            DisplayList("INICIO", True, "N")
            DisplayList("De: " & objDATA.SToC(sDataInicial) & " Até: " & objDATA.SToC(sDataFinal), True, "N")
            ' Only Migrate mode sets an integration code. With an empty code, LerArquivo returns
            ' Nothing at once and the log reports a file without NFe or NFCe.
            If Me.RadioButtonMigrate.Checked Then
                sNomeArq = "I"
            End If
            oDadosArquivo = LerArquivo(TextBoxArquivo.Text, sNomeArq, objDATA.SToD(sDataInicial).Date, objDATA.SToD(sDataFinal).Date)
            If Not oDadosArquivo Is Nothing Then
                ' The database is read only after the file has produced records, using the store
                ' code, supplier and flag.
                oDadosArquivoBase = LerBase(Almevik.ProPublicas.sCodLoja, sDataInicial, sDataFinal, sForne, bHomol)
                If Not oDadosArquivoBase Is Nothing Then
                    Result = Conciliar(oDadosArquivo, oDadosArquivoBase)
                End If
            Else
                DisplayList("Arquivo sem Informações de NFe ou NFCe !", True, "N")
            End If
        Catch ex As Exception
            Result = False
            MessageBox.Show("[Iniciar]:" & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not Me.RichTextBoxList.Text = String.Empty Then
                DisplayList("FIM", True, "N")
            End If
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Parses the semicolon-separated file into NFe and NFCe lists. It returns Nothing when the
    ''' file is missing, the integration code is blank, or no line falls inside the date range; an
    ''' empty file raises an exception. Each kept line becomes a record with Situacao N, placed in
    ''' the NFCe list when its model is 65 and in the NFe list otherwise. Both lists are then sorted
    ''' by Serie, date-time and COO.
    ''' </summary>
    Private Function LerArquivo(ByVal sFile As String, ByVal sIntegracao As String, ByVal dDtInicial As Date, ByVal dDtFinal As Date) As DadosArquivo
        Dim oFrmAlert As FrmShowAlert = Nothing
        Dim Result As DadosArquivo = Nothing
        sFile = If(sFile = Nothing, "", sFile.Trim)
        sIntegracao = If(sIntegracao = Nothing, "", sIntegracao.Trim.ToUpper)
        If Not IO.File.Exists(sFile) OrElse sIntegracao = "" Then
            Return Result
        End If
        DisplayList("Aguarde, Lendo Arquivo !", True, "N")
        Auxiliar.IniciaShow(oFrmAlert, "Aguarde, Lendo Arquivo !", Me, 0, True)
        Try
            Dim sArquivo As String() = IO.File.ReadAllLines(sFile)
            If sArquivo Is Nothing OrElse sArquivo.Count < 1 Then
                DisplayList("Arquivo Inválido ou com Conteúdo Inválido !", True, "N")
                Throw New Exception("[LerArquivo]: Arquivo Inválido ou com Conteúdo Inválido !" & vbCrLf & sFile)
            End If
            Dim sLine As String = "",
                sWKModelo As String = ""
            Dim nTotal As Integer = sArquivo.Count
            Dim nCont As Integer = 0
            For nCont = 0 To nTotal - 1
                sLine = sArquivo(nCont)
                If nCont Mod 100 = 0 OrElse nCont >= (nTotal - 1) Then
                    Auxiliar.IniciaShow(oFrmAlert, "Lendo Arquivo Invoicy (CSV)" & vbCrLf & (nCont + 1).ToString & " / " & nTotal.ToString, Me, 0, True)
                End If
                ' Blank lines are skipped, but they still count toward the total shown in the
                ' progress text.
                If sLine = "" Then Continue For

                Dim oItem As NFes = Nothing
                Select Case sIntegracao
                    ' Layout for integration code I, by RetString field number: 2 model, 3 COO, 4
                    ' Serie, 6 date with its hyphens removed, 7 consumer CNPJ or CPF, 10 value, 11
                    ' access key, 12 SEFAZ code, 13 SEFAZ message.
                    Case "I"
                        sWKModelo = Auxiliares.Publicas.objSTR.RetString(sLine, ";", 2).Trim
                        ' A line is kept only when it has a model and an issue date between the
                        ' two dates, inclusive. Both sides are cut to the day, so any time on the
                        ' final date counts as inside. A line that fails either test leaves
                        ' sWKModelo empty and oItem Nothing.
                        If sWKModelo <> "" Then
                            Dim dtAux As Date = objDATA.SToD(Auxiliares.Publicas.objSTR.RetString(sLine, ";", 6).Replace("-", "")).Date
                            If dtAux < dDtInicial OrElse dtAux > dDtFinal Then
                                sWKModelo = ""
                            End If
                        End If
                        If sWKModelo <> "" Then
                            If Result Is Nothing Then
                                Result = New DadosArquivo()
                            End If
                            oItem = New NFes() With {
                                .Chave = Auxiliares.Publicas.objSTR.RetString(sLine, ";", 11),
                                .CNPJCPFConsumidor = Auxiliares.Publicas.objSTR.RetString(sLine, ";", 7),
                                .COO = objAUX.IXROVELStrToInt64(Auxiliares.Publicas.objSTR.RetString(sLine, ";", 3)),
                                .DataHora = objDATA.SToDT(Auxiliares.Publicas.objSTR.RetString(sLine, ";", 6).Replace("-", "")),
                                .Modelo = sWKModelo,
                                .Serie = objAUX.IXROVELStrToInt(Auxiliares.Publicas.objSTR.RetString(sLine, ";", 4)),
                                .Valor = objAUX.IXROVELStrToFloat(Auxiliares.Publicas.objSTR.RetString(sLine, ";", 10)),
                                .SefazCodigo = Auxiliares.Publicas.objSTR.RetString(sLine, ";", 12),
                                .SefazMensagem = Auxiliares.Publicas.objSTR.RetString(sLine, ";", 13),
                                .Situacao = "N"
                            }
                        End If
                    ' Any other integration code ends the loop at the first non-blank line,
                    ' leaving the result empty.
                    Case Else
                        Exit For
                End Select

                If Not Result Is Nothing AndAlso Not oItem Is Nothing Then
                    If sWKModelo = "65" Then
                        If Result.oNFCes Is Nothing Then
                            Result.oNFCes = New List(Of NFes)()
                        End If
                        Result.oNFCes.Add(oItem)
                    Else
                        If Result.oNFes Is Nothing Then
                            Result.oNFes = New List(Of NFes)()
                        End If
                        Result.oNFes.Add(oItem)
                    End If
                End If
            Next
            If Not Result Is Nothing Then
                If Not Result.oNFes Is Nothing AndAlso Result.oNFes.Count > 0 Then
                    ' The sort order sets the order of the report rows and decides which duplicate
                    ' FindIndex returns first.
                    Result.oNFes = Result.oNFes.OrderBy(Function(x) x.Serie).ThenBy(Function(x) x.DataHora).ThenBy(Function(x) x.COO).ToList()
                    DisplayList("NFe: " & Result.oNFes.Count.ToString, True, "N")
                End If

                If Not Result.oNFCes Is Nothing AndAlso Result.oNFCes.Count > 0 Then
                    Result.oNFCes = Result.oNFCes.OrderBy(Function(x) x.Serie).ThenBy(Function(x) x.DataHora).ThenBy(Function(x) x.COO).ToList()
                    DisplayList("NFCe: " & Result.oNFCes.Count.ToString, True, "N")
                End If
            End If

        Catch ex As Exception
            ' The exception is rethrown to Iniciar, so the Nothing set here is never returned.
            Result = Nothing
            Throw
        Finally
            ' A result with no records in either list becomes Nothing, so callers only have to
            ' test for Nothing.
            If Not Result Is Nothing Then
                If (Result.oNFes Is Nothing OrElse Result.oNFes.Count < 1) Then
                    If (Result.oNFCes Is Nothing OrElse Result.oNFCes.Count < 1) Then
                        Result = Nothing
                    End If
                End If
            End If
            Auxiliar.FechaShowAndNull(oFrmAlert)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Reads the period's invoices from the database using the command from
    ''' Comandos_ICMS_IPI.RegC100. It builds the same NFe and NFCe lists as LerArquivo, with empty
    ''' SEFAZ fields and Situacao N. A failed read, or a result with no tables, gives Nothing; rows
    ''' from every returned table are used.
    ''' </summary>
    Private Function LerBase(ByVal sCodLoja As String, ByVal sDtInicial As String, ByVal sDtFinal As String, ByVal spForne As String, ByVal bpHomol As Boolean) As DadosArquivo
        Dim oFrmAlert As FrmShowAlert = Nothing
        Dim oCmd As New GenericCommand(),
            oSql As New ADOSeven.GenericSql()
        Dim Result As DadosArquivo = Nothing
        Try
            DisplayList("Aguarde, Lendo Informações da Base de Dados !", True, "N")
            Auxiliar.IniciaShow(oFrmAlert, "Aguarde, Lendo Informações da Base de Dados !", Me, 0, True)
            oCmd.Connection = GenericCommand.GenericConnection
            oCmd.CommandText = Comandos_ICMS_IPI.RegC100(sDtInicial, sDtFinal, sCodLoja, spForne, bpHomol)
            Dim oNFe As NFes
            Dim oDS As New DataSet()
            Dim oEx As Exception = Nothing
            If Not oSql.GenericReadSql(oDS, oCmd, "NtaFiscal", oEx, True) OrElse oDS.Tables.Count < 1 Then
                Result = Nothing
            Else
                Dim nTotal As Integer = 0,
                    nCont As Integer = 0
                For Each oTable As DataTable In oDS.Tables
                    nTotal += oTable.Rows.Count
                Next

                If nTotal > 0 Then
                    Dim sCNPJLoja As String = drEmpresa("NRO_CNPJ").ToString.Trim
                    Dim sContribuinteIpi As String = "N"
                    ' The IPI setting in online.ini, in the current directory, picks the value
                    ' column: VL_DOC1 when it is N, which is also its starting value here, and
                    ' VL_DOC otherwise.
                    objINI.VarInis("EFD PIS/COFINS", "Empresa Contribuinte do IPI", sContribuinteIpi, CurDir & "\online.ini", "RW")
                    For Each oItemTable As DataTable In oDS.Tables
                        For Each oItemRow As DataRow In oItemTable.Rows

                            If nCont Mod 100 = 0 OrElse nCont >= (nTotal - 1) Then
                                Auxiliar.IniciaShow(oFrmAlert, "Verificando Dados do Banco !" & vbCrLf & (nCont + 1).ToString & " / " & nTotal.ToString, Me, 0, True)
                            End If

                            ' oNFe is reset for each row, so a row rejected by the CNPJ test adds
                            ' nothing to the lists.
                            oNFe = Nothing
                            Dim Valor As Decimal
                            If sContribuinteIpi = "N" Then
                                Valor = oItemRow("VL_DOC1")
                            Else
                                Valor = oItemRow("VL_DOC")
                            End If

                            Dim sWkModelo As String = oItemRow("COD_MOD").ToString
                            ' ID_NOTA and SER are parsed strictly, so a non-numeric value throws
                            ' and ends the whole read. Parsing drops leading zeros: SER 001
                            ' becomes 1 and matches the Serie parsed from the file.
                            Dim sWkCOO As Long = Long.Parse(oItemRow("ID_NOTA").ToString)
                            Dim sWkSerie As Integer = Integer.Parse(oItemRow("SER").ToString)

                            ' Model 65 rows are always kept. Rows of other models are kept only
                            ' when their access key contains the store's CNPJ from drEmpresa;
                            ' under the NFe access key standard, the issuer's CNPJ is part of the
                            ' key.
                            If sWkModelo = "65" Then
                                If Result Is Nothing Then
                                    Result = New DadosArquivo()
                                End If
                                oNFe = New NFes()
                            Else
                                If oItemRow("CHV_NFE").ToString.IndexOf(sCNPJLoja) > -1 Then
                                    If Result Is Nothing Then
                                        Result = New DadosArquivo()
                                    End If
                                    oNFe = New NFes()
                                End If
                            End If

                            If Not oNFe Is Nothing Then
                                oNFe.Chave = oItemRow("CHV_NFE").ToString.Trim
                                oNFe.CNPJCPFConsumidor = ""
                                oNFe.COO = sWkCOO
                                oNFe.DataHora = oItemRow("DTA_HRA_NOTA")
                                oNFe.Modelo = sWkModelo
                                oNFe.Serie = sWkSerie
                                oNFe.Valor = Valor
                                oNFe.SefazCodigo = ""
                                oNFe.SefazMensagem = ""
                                oNFe.Situacao = "N"
                            End If

                            If Not Result Is Nothing AndAlso Not oNFe Is Nothing Then
                                If sWkModelo = "65" Then
                                    If Result.oNFCes Is Nothing Then
                                        Result.oNFCes = New List(Of NFes)()
                                    End If
                                    Result.oNFCes.Add(oNFe)
                                Else
                                    If Result.oNFes Is Nothing Then
                                        Result.oNFes = New List(Of NFes)()
                                    End If
                                    Result.oNFes.Add(oNFe)
                                End If
                            End If

                            nCont += 1
                        Next
                    Next
                    If Not Result Is Nothing Then
                        If Not Result.oNFes Is Nothing AndAlso Result.oNFes.Count > 0 Then
                            Result.oNFes = Result.oNFes.OrderBy(Function(x) x.Serie).ThenBy(Function(x) x.DataHora).ThenBy(Function(x) x.COO).ToList()
                            DisplayList("NFe Base: " & Result.oNFes.Count.ToString, True, "N")
                        End If
                        If Not Result.oNFCes Is Nothing AndAlso Result.oNFCes.Count > 0 Then
                            Result.oNFCes = Result.oNFCes.OrderBy(Function(x) x.Serie).ThenBy(Function(x) x.DataHora).ThenBy(Function(x) x.COO).ToList()
                            DisplayList("NFCe Base: " & Result.oNFCes.Count.ToString, True, "N")
                        End If
                    End If
                Else
                    DisplayList("Sem Informações na Base para Conciliação !", True, "N")
                End If
            End If
        Catch ex As Exception
            Result = Nothing
            Throw
        Finally
            ' Same rule as in LerArquivo: a result with both lists empty becomes Nothing.
            If Not Result Is Nothing Then
                If (Result.oNFes Is Nothing OrElse Result.oNFes.Count < 1) Then
                    If (Result.oNFCes Is Nothing OrElse Result.oNFCes.Count < 1) Then
                        Result = Nothing
                    End If
                End If
            End If
            Auxiliar.FechaShowAndNull(oFrmAlert)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Builds one T-SQL block that marks a sale as cancelled. It looks up tb_cfec by the record's
    ''' day, its COO as nro_controle, and its Serie padded to three digits (Serie 7 becomes '007').
    ''' From that row it captures the sale date-time as yyyyMMdd HH:mm:ss, using styles 112 and 108,
    ''' and the sale number. The variables are not declared here; Conciliar declares them once,
    ''' ahead of all the blocks.
    ''' </summary>
    Private Function MontaSQLCommandNFCe(ByVal oItem As NFes) As String
        Dim sSQLCommand As String = ""
        sSQLCommand += " select top 1 " & vbCrLf &
            "       @dtahravenda = " & vbCrLf &
            "          (convert(varchar, dta_hra_venda, 112) + ' ' + convert(varchar, dta_hra_venda, 108)), " & vbCrLf &
            "       @nrovenda = nro_venda " & vbCrLf &
            "    from " & vbCrLf &
            "       tb_cfec " & vbCrLf &
            "    where " & vbCrLf &
            "       cast(dta_hra_venda as date) = " & Auxiliares.Publicas.objSTR.QuotedStr(Auxiliares.Publicas.objDATA.DToS(oItem.DataHora), True) & vbCrLf &
            "       and nro_controle = " & Auxiliares.Publicas.objSTR.QuotedStr(oItem.COO, True) & vbCrLf &
            "       and nro_serie = " & Auxiliares.Publicas.objSTR.QuotedStr(oItem.Serie.ToString.PadLeft(3, "0"c), True) & vbCrLf &
            " " & vbCrLf &
            " if (@dtahravenda <> '' and @nrovenda <> '')" & vbCrLf &
            " begin" & vbCrLf
        ' These updates run only inside the begin block, which needs both captured values. When
        ' the first block finds no tb_cfec row, the variables are still NULL, the test is not
        ' true, and nothing is updated.
        sSQLCommand += "    update tb_pagamentos set " & vbCrLf &
            "          sts_pagamento = 'C' " & vbCrLf &
            "       where " & vbCrLf &
            "          ( " & vbCrLf &
            "             dta_hra_movimentacao = @dtahravenda " & vbCrLf &
            "             and nro_pagamento = @nrovenda " & vbCrLf &
            "          ) " & vbCrLf &
            " " & vbCrLf &
            "    update tb_itens_movimentacao set " & vbCrLf &
            "          sts_item_movimentacao = 'C' " & vbCrLf &
            "       where " & vbCrLf &
            "          ( " & vbCrLf &
            "             dta_movimentacao = @dtahravenda " & vbCrLf &
            "             and nro_movimentacao = @nrovenda " & vbCrLf &
            "          ) " & vbCrLf &
            " " & vbCrLf &
            "    update tb_vendas set " & vbCrLf &
            "          sts_venda = 'C' " & vbCrLf &
            "       where " & vbCrLf &
            "          ( " & vbCrLf &
            "             dta_hra_venda = @dtahravenda " & vbCrLf &
            "             and nro_venda = @nrovenda " & vbCrLf &
            "          ) " & vbCrLf &
            " "
        sSQLCommand += " end" & vbCrLf &
            " " & vbCrLf
        Return sSQLCommand
    End Function

    ''' <summary>
    ''' The file's record of a base invoice, matched on Serie and COO: an authorized (100, 150) or
    ''' cancelled (101) record before a rejected attempt of the same pair; -1 when none matches.
    ''' </summary>
    Private Shared Function IndiceNoArquivo(ByVal oLista As List(Of NFes), ByVal oItemBase As NFes) As Integer
        ' Example: if the file holds Serie 1 and COO 50 twice, first with code 204 and then with
        ' 100, the first search returns the second record. If only the 204 record existed, the
        ' second search would return it. Among several authorized copies, the first one in list
        ' order wins.
        Dim nIndex As Integer = oLista.FindIndex(Function(oItem1) (oItem1.Serie = oItemBase.Serie AndAlso oItem1.COO = oItemBase.COO AndAlso (oItem1.SefazCodigo = "100" OrElse oItem1.SefazCodigo = "150" OrElse oItem1.SefazCodigo = "101")))
        If nIndex < 0 Then nIndex = oLista.FindIndex(Function(oItem1) (oItem1.Serie = oItemBase.Serie AndAlso oItem1.COO = oItemBase.COO))
        Return nIndex
    End Function

    Private Function MontaSQLCommandNFe(ByVal oItem As NFes) As String
        Dim sSQLCommand As String = ""
        Return sSQLCommand
    End Function

    ''' <summary>
    ''' Ends the dialog: False gives Cancel and drops the file data, True gives OK. Setting
    ''' DialogResult closes a form shown with ShowDialog.
    ''' </summary>
    Private Sub Sair(ByVal bF12 As Boolean)
        If Not bF12 Then
            oDadosArquivo = Nothing
            Me.DialogResult = DialogResult.Cancel
        Else
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub Enter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxArquivo.KeyPress
        Dim Key As Char
        Try
            Key = e.KeyChar
        Catch ex As Exception
            MessageBox.Show(Me, "Enter_KeyPress:" & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Handles keys that reach the form, and ignores any key pressed with a modifier such as Shift
    ''' or Ctrl. Enter moves to the next control in tab order, wrapping at the end, except when the
    ''' file box is active and holds a path, where it does nothing. F9 acts like the cancel button.
    ''' </summary>
    Private Sub FormArquivoCSV_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.Modifiers <> 0 Then
                Exit Sub
            End If
            Select Case e.KeyValue
                Case Keys.Enter
                    e.Handled = True
                    Dim bSelectNext As Boolean = True
                    If sender.GetType IsNot GetType(FormArquivoCSV) Then Exit Sub
                    Dim oFrm As Form = CType(sender, Form)
                    Dim ctrl As Control = oFrm.ActiveControl
                    ' SuppressKeyPress keeps the active control from also receiving Enter as a key
                    ' press.
                    e.SuppressKeyPress = True
                    If ctrl.Name = Me.TextBoxArquivo.Name AndAlso Me.TextBoxArquivo.Text <> String.Empty Then
                        bSelectNext = False
                    End If
                    If Not bSelectNext Then Exit Sub
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                Case Keys.F9
                    F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, "FormArquivoCSV_KeyDown" & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
