' Removes old and inactive data from the store database in one confirmed run. On load the form
' connects, reads the store list into dtLojas and, when drEmpresa has a positive NRO_DIAS_BACKUP,
' computes the cutoff date dtReferencia. F12 asks twice and then runs Confirmar, which indexes,
' logs the run, deletes inactive products per store, clears SQL logs, runs the LandeZaOn
' maintenance commands, clears monthly inventory and cleans the database, in that order. Long SQL
' calls run on worker threads while the UI thread sleeps and pumps messages, and DisplayList
' writes progress lines newest-first. oCommand and dtLojas are created in Load and reused by later
' steps, so Load must succeed first.
Imports Conexao.ADOSeven.GenericSql
Imports Almevik
Imports Conexao
Imports Conexao.Util
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas

Public Class FormLimpeza
    ''' <summary>
    ''' Anchors let the frame lines and the list stretch with the window while the two buttons stay
    ''' on the bottom edge.
    ''' </summary>
    Sub New()
        InitializeComponent()
        KeyPreview = True
        ControlBox = True
        ShowIcon = False
        MinimizeBox = True
        MaximizeBox = True
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Limpeza de Banco de Dados"
        ' Width and Height here are the designer size after InitializeComponent, so the form
        ' cannot be shrunk below its layout.
        MinimumSize = New Size(Width, Height)
        lblTopLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        lblRightLine.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        lblMiddleLineTop.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        lblMiddleLineBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        lblBottomLine.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        LabelMensagem.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        RichTextBoxList.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
        RichTextBoxList.Font = New Font("Courier New", 8, FontStyle.Regular)
    End Sub
    ''' <summary>
    ''' Alert window opened by IniciaShow during Load; FechaShowAndNull releases it in Load's
    ''' Finally and again at Confirmar's end.
    ''' </summary>
    Private oFormMsg As Auxiliares.FrmShowAlert
    ''' <summary>
    ''' One command object shared by Load, Confirmar and LimpaInvMensal, so each step overwrites
    ''' CommandText and Parameters; its last text is what Confirmar's error log records.
    ''' </summary>
    Private oCommand As Conexao.GenericCommand
    Private oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Stores read in Load; Load refuses to continue when none are found, so the product loop
    ''' always has at least one store.
    ''' </summary>
    Private dtLojas As DataTable
    ''' <summary>
    ''' Cutoff set by DesenharTela as the PegaData result minus NRO_DIAS_BACKUP days, shown in the
    ''' F12 confirmation and passed to ManutencaoLimpeza.
    ''' </summary>
    Private dtReferencia As Date
    ''' <summary>
    ''' For one system-command message carrying one WParam value, calls MostrarDesktop and returns
    ''' without base handling; every other message goes to MyBase.WndProc.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            Case &H112
                If m.WParam.ToInt32() = &HF060 Then
                    Auxiliares.Publicas.objAUX.MostrarDesktop()
                    Return
                End If
        End Select
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Adds one bit to the window class style; it lives in CreateParams because the class style is
    ''' read when the window handle is created.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property
    ''' <summary>
    ''' Each step runs only after the previous one returns, so any exception skips the rest, is
    ''' shown in the list, logged with the last command text and reported in a box; Finally always
    ''' writes "FIM".
    ''' </summary>
    Private Sub Confirmar()
        Dim dt As New DataTable
        Dim sAspasSimples As String = String.Empty
        Dim Cmd As List(Of List(Of String))
        Dim CmdAux As List(Of List(Of String))
        Dim iTamanho As Integer = 0
        Try
            ' A No answer skips every step, but the Finally still writes "FIM".
            If MessageBox.Show(Me, "Para Executar Essa Função é Recomendado Que Não Use o Sistema. Continua?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                DisplayList("INICIO", True, "")
                Indexar(iTamanho, False)
                DisplayList("Gravando Log", True, "")
                Registra_Ocor("Usuario " + ProPublicas.sUser + " Realizou Limpeza de Dados na Loja " + ProPublicas.sCodLoja + " Dias de Backup " & drEmpresa("NRO_DIAS_BACKUP") & ".", objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "L", String.Empty, ProPublicas.sUser, Nothing)
                DisplayList("Gravando Log (OK)", True, "M")
                DisplayList("Verificando Produtos", True, "")
                oCommand.CommandText = LandeZaOn.SelectInativoLimpeza()
                oCommand.Parameters.Clear()
                ' THGenericReadSql returns False both on a failed read and on zero rows, so either
                ' case shows "Produtos 0/0" and skips deletion.
                If THGenericReadSql(dt, oCommand, "tb_produtos", Nothing, False) Then
                    DisplayList("Produtos " + dt.Rows.Count.ToString(), True, "")
                    ' Each entry is a list of strings; only its first string, the SQL text, is
                    ' used when building batches.
                    Cmd = LandeZaOn.DeletaInativoLimpeza()
                    ' This line is what the "M" calls below overwrite, so the counter updates in
                    ' place: with 3 products "1/3" becomes "1/3 name", then "2/3 name", then "3/3
                    ' name".
                    DisplayList("1/" + dt.Rows.Count.ToString(), True, "")
                    For Idx As Integer = 0 To dt.Rows.Count - 1
                        DisplayList((Idx + 1).ToString + "/" + dt.Rows.Count.ToString + " " + dt.Rows(Idx)("dsc_produto").ToString, True, "M")
                        ' One batch per product and store: CommandText is emptied and both
                        ' parameters are reset, so each store's batch runs with that store's
                        ' @CODLOJA.
                        For IdxL As Integer = 0 To dtLojas.Rows.Count - 1
                            oCommand.CommandText = ""
                            oCommand.Parameters.Clear()
                            oCommand.Parameters.AddWithValue("codproduto", dt.Rows(Idx)("cod_produto").ToString)
                            oCommand.Parameters.AddWithValue("@CODLOJA", dtLojas.Rows(IdxL)("COD_LOJA"))
                            For IdxC As Integer = 0 To Cmd.Count - 1
                                ' Commands touching TB_PRODUTO_BASICO join only the last store's
                                ' batch. With 3 stores, batches 0 and 1 leave them out and batch 2
                                ' includes them, so that table is hit once, after the other
                                ' stores' rows.
                                If Cmd(IdxC)(0).IndexOf("TB_PRODUTO_BASICO") >= 0 Then
                                    If IdxL = dtLojas.Rows.Count - 1 Then
                                        oCommand.CommandText += Cmd(IdxC)(0)
                                    End If
                                Else
                                    oCommand.CommandText += Cmd(IdxC)(0)
                                End If
                            Next
                            ' The GravaDeletado text for the current store closes every batch.
                            oCommand.CommandText += LandeZaOn.GravaDeletado(dtLojas.Rows(IdxL)("cod_loja"))
                            ' Execution happens only when some text was assembled for this store.
                            If oCommand.CommandText <> String.Empty Then
                                THGenericExecSqlNonQuery(oCommand, False, False, False)
                            End If
                        Next
                    Next
                    DisplayList("Produtos (OK)", True, "M")
                Else
                    DisplayList("Produtos 0/0", True, "")
                End If
                FechaShowAndNull(oFormMsg)
                DisplayList("Limpando Log SQL", True, "")
                ' Clears the SQL log for the current store only.
                ProPublicas.LimpaLogSql(Nothing, Auxiliares.Auxiliar.TipoConexao.Ado, False, ProPublicas.sCodLoja, True)

                DisplayList("Limpando Vendas, Inventários, Comissões...", True, "")
                ' Each entry holds the SQL at index 0 and a label at index 1. Store code and
                ' cutoff are passed in when the list is built, and Parameters are cleared once, so
                ' these commands run without parameters.
                CmdAux = LandeZaOn.ManutencaoLimpeza(ProPublicas.sCodLoja, objDATA.DToS(dtReferencia))
                oCommand.Parameters.Clear()
                For Idx As Integer = 0 To CmdAux.Count - 1
                    ' Counters are padded to three characters, so command 1 of 12 shows as "  1 /
                    ' 12 label".
                    DisplayList((Idx + 1).ToString.PadLeft(3) + " / " + CmdAux.Count.ToString.PadLeft(3) + " " + CmdAux(Idx)(1), True, "")
                    oCommand.CommandText = CmdAux(Idx)(0)
                    THGenericExecSqlNonQuery(oCommand, False, False, False)
                Next
                ' The automatic mode takes its window from DTA_FATURAMENTO and NRO_DIAS_BACKUP,
                ' not from dtReferencia.
                LimpaInvMensal(False)

                DisplayList("Indexando Banco", True, "")
                ' Errors in the cleaning branch are shown inside Indexar and not rethrown, so they
                ' never reach the Catch below.
                Indexar(iTamanho, True)
            End If
        Catch ex As Exception
            DisplayList("** Erro: " + ex.ToString, True, "")
            ' A failure while writing the error log is swallowed, so the original error is still
            ' shown in the box.
            Try
                ' Nothing becomes an empty string, so the comparison and concatenation below work,
                ' and the command is appended to the log only when there is text.
                oCommand.CommandText = If(oCommand.CommandText Is Nothing, "", oCommand.CommandText)
                Registra_Ocor("Erro Manutencao-Limpeza (Confirma): " + ex.Message + If(oCommand.CommandText = String.Empty, "", vbNewLine + "Comando: " + vbNewLine + oCommand.CommandText), objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "L", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
            Catch exLog As Exception
            End Try
            MessageBox.Show("Confirmar: " + vbNewLine + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShowAndNull(oFormMsg)
            DisplayList("FIM", True, "")
        End Try

    End Sub
    ''' <summary>
    ''' Runs only from Load, after the store and backup-days checks pass. It rethrows any error with
    ''' a prefix, which makes Load show it and close the form.
    ''' </summary>
    Private Sub DesenharTela()
        Try
            dtReferencia = PegaData(oCommand.Connection)
            ' Multiplying by -1 subtracts the days, so 30 backup days gives AddDays(-30) from the
            ' date PegaData returns.
            dtReferencia = dtReferencia.AddDays(drEmpresa("NRO_DIAS_BACKUP") * (-1))
            Text = Text + " (" + drEmpresa("cod_loja").ToString() + " - " + drEmpresa("dsc_loja").ToString + ")"
            LabelMensagem.Text = "Esta Limpeza irá ELIMINAR" + vbNewLine +
                "      Log da Base de Dados" + vbNewLine +
                "      Produtos INATIVOS - EXCLUÍDOS" + vbNewLine +
                "Dados ANTERIORES a " + objDATA.DToC(dtReferencia) + " (" + drEmpresa("NRO_DIAS_BACKUP").ToString() + " Dias de Back-Up)" + vbNewLine +
                "      Vendas / Ecommerce" + vbNewLine +
                "         Cupons Fiscais / NFC-e / SAT / NF-e" + vbNewLine +
                "      Movimentações" + vbNewLine +
                "         Brindes / Caixa / Encomendas / Orçamentos / Titulos" + vbNewLine +
                "      Movimentação de Produtos" + vbNewLine +
                "         Lotes / Controlados / Pedidos / Transferências" + vbNewLine

            ' Read-only, so only DisplayList changes the list.
            RichTextBoxList.ReadOnly = True
            RichTextBoxList.Clear()
        Catch ex As Exception
            Throw New Exception("DesenharTela: " + vbNewLine + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Newest entries go on top. With sFuncao "M" the top entry is replaced instead, so a progress
    ''' line can update in place: "A" vbLf "B" vbLf replaced by "C" gives "C" vbLf "B" vbLf. An
    ''' empty box has no vbLf, so it falls through to a normal prepend. Refresh and DoEvents let the
    ''' line appear while long work runs on the UI thread.
    ''' </summary>
    Public Sub DisplayList(ByVal sMsg As String, ByVal bHora As Boolean, ByVal sFuncao As String)
        Dim nLenght As Integer = -1
        If sFuncao = "M" Then
            ' Every entry ends in vbLf, so the first vbLf marks the end of the top entry.
            nLenght = RichTextBoxList.Text.IndexOf(vbLf)
            If nLenght > -1 Then
                RichTextBoxList.Text = If(bHora, DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " ", "") + sMsg + vbLf + RichTextBoxList.Text.Substring(nLenght + 1)
            End If
        End If
        If nLenght < 0 Then
            RichTextBoxList.Text = If(bHora, DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " ", "") + sMsg + vbLf + RichTextBoxList.Text
        End If
        RichTextBoxList.Refresh()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' With bLimpa False, checks the connection, calls VerBancos and runs IndexTabela and then
    ''' LandeZaOn.Index for the server's database; failures are rethrown with a prefix. With bLimpa
    ''' True, runs LandeZaOn.Banco on a new command and only shows errors. Both run directly on the
    ''' UI thread, not through the TH helpers. The local oFormMsg and oAdo hide the fields of the
    ''' same name.
    ''' </summary>
    Private Sub Indexar(ByRef iTamanho As Integer, bLimpa As Boolean)
        Dim Server As Util.Server
        Dim Cmd As New GenericCommand
        Dim oFormMsg As New Auxiliares.FrmShowAlert
        Dim oAdo As New Conexao.ADOSeven.GenericSql
        Dim dt As New DataTable
        Try
            If Not bLimpa Then
                DisplayList("Indexando Banco", True, "")
                If ProPublicas.VerDadosInicial(Me, Server, Cmd.Connection, False, False, ProPublicas.sCodLoja, True, True, False, Auxiliares.Auxiliar.TipoConexao.Ado, False) Then
                    ProPublicas.VerBancos()
                    Cmd.CommandText = StringConexao.IndexTabela()
                    oAdo.GenericExecSqlNonQuery(Cmd, True, False, False, True)
                    Cmd.CommandText = LandeZaOn.Index(Server.sBD)
                    oAdo.GenericExecSqlNonQuery(Cmd, True, False, False, True)
                End If
            Else
                Try
                    DisplayList("Limpando Banco", True, "")
                    ' A new command, so VerDadosInicial sets up a fresh connection for the
                    ' cleaning step.
                    Cmd = New GenericCommand
                    If ProPublicas.VerDadosInicial(Me, Server, Cmd.Connection, True, False, ProPublicas.sCodLoja, False, True, False, Auxiliares.Auxiliar.TipoConexao.Ado, False) Then
                        Cmd.CommandText = LandeZaOn.Banco(Server.sBD)
                        oAdo.GenericExecSqlNonQuery(Cmd, True, False, False, False)
                    Else
                        DisplayList("Não Foi Possível Conectar ao Banco", True, "")
                    End If
                Catch ex As Exception
                    DisplayList("Erro ao Limpar Banco" + vbNewLine + ex.Message, True, "")
                End Try
            End If
        Catch ex As Exception
            Throw New Exception("Erro Indexar" + vbNewLine + ex.Message)
        End Try
    End Sub
    Private Sub LimpaInvMensal(bManual As Boolean)
        Dim diI, diF, diD As New Date
        Dim iMes As Integer
        Dim sDtBegin, sDtEnd As String : sDtBegin = String.Empty : sDtEnd = String.Empty
        Dim oForm As New FormDat002
        Try
            oCommand.CommandText = LandeZaOn.LimpaInv()
            If Not bManual Then
                diI = drEmpresa("DTA_FATURAMENTO")
                diI = diI.AddDays(drEmpresa("NRO_DIAS_BACKUP") * (-1))
                diF = drEmpresa("DTA_FATURAMENTO")
            Else
                oForm.ShowDialog(Me)
                ' Leaving the dialog through F9 exits without deleting anything.
                If oForm._bF9 Then
                    Exit Sub
                ElseIf oForm.sDtInicio <> String.Empty AndAlso oForm.sDtFinal <> String.Empty Then
                    diI = objDATA.SToD(oForm.sDtInicio)
                    diF = objDATA.SToD(oForm.sDtFinal)
                End If
            End If
            ' DateDiff by month counts month boundaries crossed: a start on the 15th and an end on
            ' the 10th two months later gives 2.
            iMes = DateDiff(DateInterval.Month, diI, diF)
            DisplayList("Limpando Inventário Mensal", True, "")
            If iMes > 0 Then
                For Ct As Integer = 0 To iMes - 1
                    ' Each pass covers one whole month from day 01 to its last day, so the first
                    ' range starts before diI when diI falls mid-month.
                    diD = diI.AddMonths(Ct)
                    sDtBegin = objDATA.DToS(diD)
                    ' The first six characters of the DToS string are used as the month part, and
                    ' "01" makes the first day.
                    sDtBegin = sDtBegin.Substring(0, 6) + "01"
                    ' DaysInMonth gives 28 to 31, including leap years.
                    sDtEnd = sDtBegin.Substring(0, 6) + CStr(Date.DaysInMonth(diD.Year, diD.Month))
                    DisplayList("Limpando Inventário Mensal " + objDATA.SToC(sDtBegin) + " ate " + objDATA.SToC(sDtEnd), True, "")
                    oCommand.Parameters.Clear()
                    oCommand.Parameters.AddWithValue("@DTAINICIO", sDtBegin)
                    oCommand.Parameters.AddWithValue("@DTAFINAL", sDtEnd)
                    oCommand.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    oAdo.GenericExecSqlNonQuery(oCommand, True, False, False, True)
                Next
                ' The tail runs from the day after the last month's end up to diF, only when that
                ' gap is positive. In the example above, the months covered are those of the 15th
                ' and the month after, and the tail is the 1st to the 10th, a difference of 9
                ' days.
                If CInt(DateDiff(DateInterval.Day, objDATA.SToD(sDtEnd).AddDays(1), diF)) > 0 Then
                    sDtBegin = objDATA.DToS(objDATA.SToD(sDtEnd).AddDays(1))
                    ' The " 23:59:59" suffix makes the range include the whole final day.
                    sDtEnd = objDATA.DToS(diF) + " 23:59:59"
                    DisplayList("Limpando Inventário Mensal " + objDATA.SToC(sDtBegin) + " ate " + objDATA.SToC(sDtEnd), True, "")
                    oCommand.Parameters.Clear()
                    oCommand.Parameters.AddWithValue("@DTAINICIO", sDtBegin)
                    oCommand.Parameters.AddWithValue("@DTAFINAL", sDtEnd)
                    oCommand.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    oAdo.GenericExecSqlNonQuery(oCommand, True, False, False, True)
                End If
            Else
                ' No month boundary was crossed, so one range covers diI to the end of diF.
                sDtBegin = objDATA.DToS(diI)
                sDtEnd = objDATA.DToS(diF) + " 23:59:59"
                DisplayList("Limpando Inventário Mensal " + objDATA.SToC(sDtBegin) + " ate " + objDATA.SToC(sDtEnd), True, "")
                oCommand.Parameters.Clear()
                oCommand.Parameters.AddWithValue("@DTAINICIO", sDtBegin)
                oCommand.Parameters.AddWithValue("@DTAFINAL", sDtEnd)
                oCommand.Parameters.AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                oAdo.GenericExecSqlNonQuery(oCommand, True, False, False, True)
            End If
            If bManual Then
                Registra_Ocor("Usuario " + ProPublicas.sUser + " Realizou Limpeza de Inventario Mensal " + ProPublicas.sCodLoja + " Data de " + objDATA.DToS(diI) + " Ate " + objDATA.DToS(diF) + ".", objDATA.DToS(drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "L", String.Empty, ProPublicas.sUser, Nothing)
            End If
        Catch ex As Exception
            Throw New Exception("Erro LimpaInvMensal" + vbNewLine + ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Setting DialogResult closes the form when shown modally and hands Cancel to the caller.
    ''' </summary>
    Public Sub Sair()
        Me.DialogResult = DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Runs GenericExecSqlNonQuery on a worker thread and polls every 500 ms with DoEvents, so the
    ''' window keeps repainting. A worker exception is kept in retorno and rethrown on the UI
    ''' thread, so the caller's Catch sees it.
    ''' </summary>
    Private Function THGenericExecSqlNonQuery(oCommand As Conexao.GenericCommand, bDisplayMessage As Boolean, Optional bQtdRow As Boolean = False, Optional bTimer As Boolean = True) As Boolean
        Dim bRetorno As Boolean = False
        Dim retorno As Exception
        Try
            retorno = Nothing
            Dim j As New System.Threading.Thread(
                Sub()
                    Try
                        bRetorno = oAdo.GenericExecSqlNonQuery(oCommand, bDisplayMessage, bQtdRow, bTimer, True)
                    Catch ex As Exception
                        bRetorno = False
                        If bDisplayMessage Then
                            MessageBox.Show("THGenericExecSqlNonQuery" + vbNewLine + ex.ToString)
                        End If
                        retorno = ex
                    End Try
                End Sub)
            j.Start()

            ' Polling instead of Join keeps the message pump running, including Timer1 and key
            ' handlers.
            While j.IsAlive
                System.Threading.Thread.Sleep(500)
                Application.DoEvents()
            End While
            j = Nothing

            If Not (retorno Is Nothing) Then
                Throw retorno
            End If
        Catch ex As Exception
            bRetorno = False
            Throw
        End Try
        Return bRetorno
    End Function
    ''' <summary>
    ''' Same worker-thread pattern for reads. Returns True only when the read succeeds and yields at
    ''' least one row. dtDados and retorno are always set in Finally, and a worker exception is
    ''' shown from the worker thread rather than rethrown.
    ''' </summary>
    Private Function THGenericReadSql(ByRef dtDados As DataTable, ByVal oCommand As Conexao.GenericCommand, ByVal sTableName As String, Optional ByRef retorno As Exception = Nothing, Optional bTimer As Boolean = True) As Boolean
        Dim dtRetorno As New DataTable
        Dim Exc As New Exception
        Dim bRetorno As Boolean = False
        Try
            Dim thread1 As System.Threading.Thread = New System.Threading.Thread(
                Sub()
                    Try
                        bRetorno = oAdo.GenericReadSql(dtRetorno, oCommand, sTableName, Exc, bTimer)
                    Catch ex As Exception
                        bRetorno = False
                        MessageBox.Show("THGenericReadSql" + vbNewLine + ex.ToString())
                    End Try
                End Sub)
            thread1.Start()

            While thread1.IsAlive
                System.Threading.Thread.Sleep(500)
                Application.DoEvents()
            End While
            thread1 = Nothing

            bRetorno = bRetorno AndAlso dtRetorno.Rows.Count > 0
        Catch ex As Exception
            bRetorno = False
            dtRetorno = New System.Data.DataTable
            Exc = New Exception
        Finally
            dtDados = dtRetorno
            retorno = Exc
        End Try
        Return bRetorno
    End Function
    ''' <summary>
    ''' KeyPreview lets the form see keys first. F9 and F12 route to the button handlers, whose own
    ''' Enabled checks block a second run.
    ''' </summary>
    Private Sub FormLimpeza_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim iTamanho As Integer
        Select Case e.KeyCode
            Case Keys.F9
                F9Button_Click(sender, New System.EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New System.EventArgs)
            ' A run turns F9 and F12 off as F12's own does, so no other run starts on top of it
            ' while its messages are pumped.
            Case Keys.I, Keys.L
                If Control.ModifierKeys = Keys.Control AndAlso F12Button.Enabled Then
                    F9Button.Enabled = False : F12Button.Enabled = False
                    Try
                        DisplayList("INICIO", True, "")
                        If e.KeyCode = Keys.L Then LimpaInvMensal(True)
                        Indexar(iTamanho, True)
                        DisplayList("FIM", True, "")
                    Finally
                        F9Button.Enabled = True : F12Button.Enabled = True
                    End Try
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Both buttons are turned off before closing, so a repeated F9 during close does nothing.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' The list is cleared, then two confirmations defaulting to No must pass before Confirmar asks
    ''' its own third one. The buttons are re-enabled whatever the answers.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                RichTextBoxList.Clear()
                If MessageBox.Show("Todas as Informações com Data Inferior a " + objDATA.DToC(dtReferencia) + " serão Excluídas !" + vbNewLine + "Deseja Continuar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    If MessageBox.Show("Confirma Limpeza das Informações da Base de Dados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' The timer runs only during Confirmar and is stopped right after it
                        ' returns.
                        Timer1.Enabled = True
                        Confirmar()
                    End If
                End If
                Timer1.Stop()
                Timer1.Enabled = False
                F9Button.Enabled = True
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " + vbNewLine + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Any failed check sets sAux, which shows the reason and closes the form through Sair; an
    ''' exception does the same. The alert is released in Finally either way.
    ''' </summary>
    Private Sub FormLimpeza_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtaux As New DataTable
        Dim Server As Util.Server
        Dim sAux As String = ""
        Try
            IniciaShow(oFormMsg, "Conectando a Base de Dados !", Me, 0, True)
            If ProPublicas.VerDadosInicial(Me, Server, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True, False, False, Auxiliares.Auxiliar.TipoConexao.Ado, False) Then
                IniciaShow(oFormMsg, "Verificando Dias de Backup !", Me, 0, True)
                oCommand = New GenericCommand
                oCommand.Connection = GenericCommand.GenericConnection
                oCommand.CommandText = LandeZaOn.SelectLojas()
                oCommand.Parameters.Clear()
                dtLojas = New DataTable
                If oAdo.GenericReadSql(dtLojas, oCommand, "TB_DADOS_EMPRESAS", Nothing, True) AndAlso Not dtLojas Is Nothing AndAlso dtLojas.Rows.Count > 0 Then
                    ' drEmpresa is checked for Nothing before it is read; a zero or negative
                    ' NRO_DIAS_BACKUP is rejected, so the cutoff always lies before PegaData's
                    ' date.
                    If Not drEmpresa Is Nothing AndAlso drEmpresa("NRO_DIAS_BACKUP") > 0 Then
                        DesenharTela()
                    Else
                        sAux = "Dias de Backup não Configurado na Tela de Parâmetro !"
                    End If
                Else
                    sAux = "Empresa(s) não Cadastrada(s) !"
                End If
            Else
                sAux = "Não foi Possível Conectar a Base de Dados !"
            End If
            If sAux <> String.Empty Then
                MessageBox.Show(sAux, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show("FormLimpeza_Load: " + vbNewLine + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Sair()
        Finally
            FechaShowAndNull(oFormMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Each tick pumps messages; any exception is ignored, so a tick never raises an error.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
End Class
