' Presents a list of fiscal-printer functions and runs the chosen one, either directly on the UI
' thread for the dialog-driven items or on a worker thread for the file and reading jobs. For a
' threaded job, a starter on the UI thread collects a range, shows a FrmShowAlert and starts
' _thExecuta on Gerar with a semicolon-separated parameter string. It then loops, sleeping five
' seconds between calls to Tela, until _bFinaliza is set. Gerar strips the leading numeric code
' and hands the rest to one worker method, which calls ImpressoraFiscal.Fiscal, signs or reports
' the result, and reaches the UI only through Tela and Mensagem, both of which re-enter themselves
' with Invoke when off the UI thread. _bExecuta, _bFinaliza and _thExecuta.IsAlive are the shared
' state: VerificaThread must run before each start, and ParaThread aborts a live worker when F9,
' Escape or the alert's Esc asks for it.
Imports System.Threading
Imports Auxiliares
Imports System.IO
Imports System.Text
Imports Almevik

Public Class FormMenuFiscal

    ''' <summary>
    ''' Terminal code; a caller may fill it before the form is shown, otherwise MenuFiscal_Shown
    ''' takes it from online.ini or from the terminal picked in FormPesquisa. Every threaded job
    ''' appends it as the last field of the worker's parameter string.
    ''' </summary>
    Public _sNroTerminal As New String(String.Empty)
    ''' <summary>
    ''' Terminal description; it goes into the title only when both it and _sNroTerminal are
    ''' non-blank after trimming.
    ''' </summary>
    Public _sDscTerminal As New String(String.Empty)

    ''' <summary>
    ''' Its Connection is the one handed to VerDadosInicial and later lent to FormPesquisa and
    ''' FormBlocoX; its CommandText is set only for the terminal lookup.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _strDados As New Conexao.Util.Server
    ''' <summary>
    ''' Row for the current terminal, from the Terminal query or from FormPesquisa. Its
    ''' COD_IMPRESSORA_FISCAL column is passed by Executar to nearly every menu action, and AC1704
    ''' builds its file name from NRO_SERIE_IMPRESSORA.
    ''' </summary>
    Dim _drTerminal As DataRow
    Dim _oMessage As New Auxiliares.SMessages
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' Progress alert shared by the starters, Tela and ParaThread. Tela replaces it when bInicio is
    ''' True and hands it to FechaShow once _bFinaliza is set; its _bEsc flag is how the operator's
    ''' Esc reaches the abort path.
    ''' </summary>
    Dim _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Created unstarted, so IsAlive is False before the first job; each starter assigns a fresh
    ''' Thread on Gerar because a Thread object cannot be started a second time.
    ''' </summary>
    Dim _thExecuta As New Thread(AddressOf Gerar)
    ''' <summary>
    ''' Ends the starters' polling loops. Tela sets it when the worker is no longer alive, a
    ''' worker's general catch sets it on failure, and ParaThread sets it after an abort;
    ''' VerificaThread clears it before the next start.
    ''' </summary>
    Dim _bFinaliza As Boolean
    ''' <summary>
    ''' Marks a worker run in progress. Each worker sets it on entry and clears it on normal or
    ''' failed exit, and every threaded starter returns at once while it is True, which matters
    ''' because Tela's DoEvents lets a second menu click arrive during a polling loop.
    ''' </summary>
    Dim _bExecuta As Boolean

    ''' <summary>
    ''' The button is disabled while this runs so a repeated press is ignored. VerificaThread asks
    ''' to stop a running job first, and the form closes only when it returns True, so declining the
    ''' abort keeps the form open.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                If VerificaThread() Then
                    Call Sair()
                End If
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Double-click and Enter in MenuListBox_KeyDown both send the selected index to Executar,
    ''' which reads it as an enumMenuFiscal value.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles MenuListBox.DoubleClick
        Try
            Call Executar(MenuListBox.SelectedIndex)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ListBox1_DoubleClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Worker job for code 4. After Gerar strips the code, field 1 is the printer code used as key,
    ''' 2 the text True or False for a date range, 3 and 4 the starter's sInicio and sFinal (read
    ''' here into sMfadicional and sNroSerie), and 5 the terminal.
    ''' </summary>
    Private Function AC1704(ByVal sParametro As String) As Boolean
        Dim sChave As New String(String.Empty)
        Dim sMfadicional As New String(String.Empty)
        Dim sNroSerie As New String(String.Empty)
        Dim sDir As New String(String.Empty)
        Dim sChvPrivada As New String(String.Empty)
        Dim sPath As New String(String.Empty)
        Dim sNome As New String(String.Empty)
        Dim sChvPublica As New String(String.Empty)
        Dim sModulo As New String(String.Empty)

        Try
            AC1704 = False
            ' Called from the worker, so it is marshalled to the UI thread; with an empty message
            ' it only refreshes the form, since the worker calling it is still alive.
            Call Tela(String.Empty, False)
            If Not _bExecuta Then
                _bExecuta = True
                sChave = Publicas.objSTR.RetString(sParametro, ";", 1)

                ' Field 2 is a Boolean the starter turned into the text True or False; VB converts
                ' it back here, and any other text throws InvalidCastException into the general
                ' catch.
                Dim bData As Boolean = Publicas.objSTR.RetString(sParametro, ";", 2)
                sMfadicional = Publicas.objSTR.RetString(sParametro, ";", 3)
                sNroSerie = Publicas.objSTR.RetString(sParametro, ";", 4)
                sModulo = Publicas.objSTR.RetString(sParametro, ";", 5)
                ' Both start as the COTEPE folder under the process's current directory, so the
                ' output location follows whatever CurDir is at run time; sDir then becomes the
                ' fixed-name source file and sPath the timestamped target.
                sDir = CurDir() & "\COTEPE\"
                sPath = CurDir() & "\COTEPE\"

                If (Not sPath = String.Empty) Then Call Publicas.objAUX.AjeitaPath(sPath, "\")

                ' The name is "MFD", the printer serial passed through PadR to 20 characters with
                ' "0", DToS of now, DToHS of now with its colons removed (a time 14:05:09
                ' contributes 140509), and ".TXT".
                sNome = "MFD" & Publicas.objSTR.PadR(_drTerminal("NRO_SERIE_IMPRESSORA").ToString, 20, "0"c) & _oData.DToS(Date.Now) & _oData.DToHS(Date.Now).Replace(":", "") & ".TXT"
                sPath = sPath & sNome
                ' bData picks the fixed-name file taken after generation: ATO_MFD_DATA.TXT for a
                ' date range, ATO_MFD_COO.TXT for a COO range.
                If bData Then
                    sDir = sDir & "ATO_MFD_DATA.TXT"
                Else
                    sDir = sDir & "ATO_MFD_COO.TXT"
                End If
                Tela("Gerando Arquivo AC 1704!", True)

                Call clsEAD.RetornarChaves(sChvPrivada, sChvPublica)
                AC1704 = ImpressoraFiscal.Fiscal.ArquivoAC1704(sChave, bData, sMfadicional, sNroSerie, sPath, sChvPrivada, sChvPublica)
                If AC1704 Then
                    ' On success the fixed-name file is copied to the timestamped name and the
                    ' original is deleted only once the copy is present. File.Copy without an
                    ' overwrite flag throws IOException if sPath already exists, which lands in
                    ' the general catch and is shown to the operator.
                    Call System.IO.File.Copy(sDir, sPath)
                    If System.IO.File.Exists(sPath) Then
                        Call System.IO.File.Delete(sDir)
                    End If
                    sDir = sPath
                    ' The timestamped copy is signed in place with AssinaturaEAD(..., True, ""),
                    ' whereas MF and MFD pass False and write the line they get back into a
                    ' separate .TXT.
                    If clsEAD.AssinaturaEAD(sDir, True, "") Then
                        Call Mensagem("Arquivo " & sDir & " Gerado!")
                    Else
                        Call Mensagem("Não Foi Possível Assinar Arquivo " & sDir & "!")
                    End If
                Else
                    ' On failure the printer library's _sbErro text is shown; when it is empty a
                    ' blank message box is still shown.
                    If Not ImpressoraFiscal.Fiscal._sbErro.ToString = String.Empty Then
                        Call Mensagem(ImpressoraFiscal.Fiscal._sbErro.ToString)
                    Else
                        Call Mensagem(String.Empty)
                    End If
                End If
                Tela("Finalizado", False)
                ' Clearing _bExecuta lets the next start proceed; _bFinaliza is left to Tela,
                ' which sets it on the UI thread once this worker thread has exited.
                _bExecuta = False
            End If
        Catch ex As ThreadAbortException
            AC1704 = False
        Catch ex As Exception
            ' Any other failure is reported on the UI thread, and _bFinaliza is set directly so
            ' the starter's loop stops even if this thread is still alive at the next check.
            Tela("Erro AC1704", False)
            Mensagem(ex.Message)
            AC1704 = False
            _bExecuta = False
            _bFinaliza = True
        End Try
    End Function

    ''' <summary>
    ''' Starter for code 2, with no range question: the worker string is "2;printer code;terminal;",
    ''' so printer code 17 and terminal 003 reach MF as "17;003;", read as key and terminal.
    ''' </summary>
    Private Function ArquivoMF(ByVal sTipo As String) As Boolean
        Dim sMsg As New String(String.Empty)

        Try
            ArquivoMF = False
            If Not _bExecuta Then
                If VerificaThread() Then
                    _oMsg = New FrmShowAlert

                    _oMsg.lblMSG.Text = "Aguarde Verificando MF"
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    ' Reached only after VerificaThread returned True, so a thread still alive
                    ' here is one the operator agreed to stop or one still unwinding from
                    ' ParaThread's abort.
                    If _thExecuta.IsAlive Then _thExecuta.Abort()
                    _thExecuta = New Thread(AddressOf Gerar)

                    _thExecuta.Start(2 & ";" & sTipo & ";" & _sNroTerminal & ";")

                    Call Tela(_oMsg.lblMSG.Text, False)
                    ' While waiting, the UI thread is serviced only inside Tela, so the worker's
                    ' Invoke calls and operator input can wait up to one five-second pass. The
                    ' label alternates between "Aguarde" and the job text, and the loop ends when
                    ' Tela sees the worker gone or a worker or ParaThread sets _bFinaliza.
                    Do While Not _bFinaliza
                        Thread.Sleep(5000)
                        If Not sMsg = "Aguarde" Then
                            sMsg = "Aguarde"
                        Else
                            sMsg = "Gerando Arquivo MF!"
                        End If
                        Tela(sMsg, False)
                    Loop
                End If
            End If
        Catch ex As ThreadAbortException
            ArquivoMF = False
        Catch ex As Exception
            ' Wrapped with the starter's name and rethrown to Executar, which passes the message
            ' on to the list handlers that show it; Finally still hands the alert to FechaShow.
            Throw New Exception("Erro ArquivoMF" & vbNewLine & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Starter for code 3. The operator picks a range kind: Yes takes a date range from FormDat002
    ''' and No a CRZ range from FormMfr001, and bMsg records which (True for dates) so the worker
    ''' reads it as bData.
    ''' </summary>
    Private Function ArquivoMFD(ByVal stipo As String)
        Dim bMsg As New Boolean
        Dim sMsg As New String(String.Empty)
        Dim oForm As New Almevik.FormDat002
        Dim oMFr001 As New FormMfr001
        Dim ret As New DialogResult
        Dim bF9 As Boolean
        Dim sInicio As New String(String.Empty)
        Dim sFinal As New String(String.Empty)

        Try
            ArquivoMFD = False
            If Not _bExecuta Then
                If VerificaThread() Then
                    _oMsg = New FrmShowAlert

                    _oMsg.lblMSG.Text = "Aguarde Verificando MFD"
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    ret = _oMessage.SvMsgBox("Atenção", "Por Faixa de", MessageBoxIcon.Question, "Yes;No;Cancel;", "Data;CRZ;Cancelar;", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)
                    Select Case ret
                        Case DialogResult.Cancel
                            ' Cancel leaves through Exit Try, so no worker starts and Finally
                            ' still hands the alert to FechaShow.
                            Exit Try
                        Case DialogResult.Yes
                            bMsg = True
                            Call oForm.ShowDialog(Me)
                            ' Each range form's _bF9 is True when it was left without a range, so
                            ' bF9 is inverted to mean "go ahead"; if no case ran it stays False
                            ' and nothing starts.
                            bF9 = Not oForm._bF9
                            If bF9 Then
                                sInicio = oForm.sDtInicio
                                sFinal = oForm.sDtFinal
                            End If
                        Case DialogResult.No
                            bMsg = False
                            Call oMFr001.ShowDialog(Me)
                            bF9 = Not oMFr001._bF9
                            If bF9 Then
                                sInicio = oMFr001._sInicio
                                sFinal = oMFr001._sFinal
                            End If
                    End Select

                    If bF9 Then
                        If _thExecuta.IsAlive Then _thExecuta.Abort()
                        _thExecuta = New Thread(AddressOf Gerar)

                        ' Layout after the code: printer code, date-range flag, start, end,
                        ' terminal, e.g. "3;17;False;0010;0020;003;" for a CRZ range 0010 to 0020.
                        _thExecuta.Start(3 & ";" & stipo & ";" & bMsg & ";" & sInicio & ";" & sFinal & ";" & _sNroTerminal & ";")

                        Call Tela(_oMsg.lblMSG.Text, False)
                        Do While Not _bFinaliza
                            Thread.Sleep(5000)
                            If Not sMsg = "Aguarde" Then
                                sMsg = "Aguarde"
                            Else
                                sMsg = "Gerando Arquivo MFD!"
                            End If
                            Tela(sMsg, False)
                        Loop
                    End If
                End If
            End If
        Catch ex As ThreadAbortException
            ArquivoMFD = False
        Catch ex As Exception
            Throw New Exception("Erro ArquivoMFD" & vbNewLine & ex.Message)
        Finally
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Starter for code 4, with the same flow as ArquivoMFD except that the No branch asks for a
    ''' COO range, relabelling FormMfr001's Label6 to "COO" before showing it.
    ''' </summary>
    Private Function ArquivoAC1704(ByVal stipo As String)

        Dim bMsg As Boolean
        Dim sMsg As New String(String.Empty)
        Dim oForm As New Almevik.FormDat002
        Dim oMFr001 As New FormMfr001
        Dim ret As New DialogResult
        Dim bF9 As Boolean
        Dim sInicio As New String(String.Empty)
        Dim sFinal As New String(String.Empty)

        Try
            ArquivoAC1704 = False
            If Not _bExecuta Then
                If VerificaThread() Then
                    _oMsg = New FrmShowAlert

                    _oMsg.lblMSG.Text = "Aguarde Verificando AC 1704"
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    ret = _oMessage.SvMsgBox("Atenção", "Por Faixa de", MessageBoxIcon.Question, "Yes;No;Cancel;", "Data;COO;Cancelar;", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)
                    Select Case ret
                        Case DialogResult.Cancel
                            Exit Try
                        Case DialogResult.Yes
                            bMsg = True
                            Call oForm.ShowDialog(Me)
                            bF9 = Not oForm._bF9
                            If bF9 Then
                                sInicio = oForm.sDtInicio
                                sFinal = oForm.sDtFinal
                            End If
                        Case DialogResult.No
                            bMsg = False
                            oMFr001.Label6.Text = "COO"
                            Call oMFr001.ShowDialog(Me)
                            bF9 = Not oMFr001._bF9
                            If bF9 Then
                                sInicio = oMFr001._sInicio
                                sFinal = oMFr001._sFinal
                            End If
                    End Select

                    If bF9 Then
                        If _thExecuta.IsAlive Then _thExecuta.Abort()
                        _thExecuta = New Thread(AddressOf Gerar)

                        _thExecuta.Start(4 & ";" & stipo & ";" & bMsg & ";" & sInicio & ";" & sFinal & ";" & _sNroTerminal & ";")

                        Call Tela(_oMsg.lblMSG.Text, False)
                        Do While Not _bFinaliza
                            Thread.Sleep(5000)
                            If Not sMsg = "Aguarde" Then
                                sMsg = "Aguarde"
                            Else
                                sMsg = "Gerando Arquivo AC 1704!"
                            End If
                            Tela(sMsg, False)
                        Loop
                    End If
                End If
            End If
        Catch ex As ThreadAbortException
            ArquivoAC1704 = False
        Catch ex As Exception
            Throw New Exception("Erro ArquivoMFDTXT" & vbNewLine & ex.Message)
        Finally
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Runs on the UI thread with no worker: FormSelecionar lists the members of
    ''' ClassFuncoes.BlocoX, and the chosen CodigoLista selects either the pending-items query or
    ''' FormBlocoX. A code matching neither case does nothing.
    ''' </summary>
    Private Sub BlocoX()
        Dim oFormMenu As FormBlocoX
        Dim oFrmSel As FormSelecionar

        oFormMenu = Nothing
        oFrmSel = Nothing
        Try
            oFrmSel = New FormSelecionar
            oFrmSel.ListaEnum = GetType(ClassFuncoes.BlocoX)
            Call oFrmSel.ShowDialog(Me)

            Select Case CType(oFrmSel.CodigoLista, ClassFuncoes.BlocoX)
                Case ClassFuncoes.BlocoX.fPAFConsultarPendenciasContribuinte
                    Call ClassFuncoes.WS_ConsultarPendenciasContribuinte("")

                Case ClassFuncoes.BlocoX.fBLOCOXReducaoZEstoque
                    oFormMenu = New FormBlocoX
                    ' FormBlocoX receives this form's connection through its _oComando1 command.
                    oFormMenu._oComando1.Connection = _oComando.Connection
                    Call oFormMenu.ShowDialog(Me)

            End Select

        Catch ex As Exception
            Throw New Exception("BlocoX: " & vbNewLine & ex.Message)
        Finally
            ' Both dialogs are disposed in Finally, so they are released even when the selected
            ' action throws.
            If Not oFrmSel Is Nothing Then
                oFrmSel.Dispose()
                oFrmSel.Refresh()
                oFrmSel = Nothing
            End If
            If Not oFormMenu Is Nothing Then
                oFormMenu.Dispose()
                oFormMenu.Refresh()
                oFormMenu = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Starter for code 9, shaped like ArquivoAC1704: a date range via FormDat002 or a COO range
    ''' via FormMfr001, after which ESPELHO runs on the worker.
    ''' </summary>
    Private Function EspelhoMFD(ByVal stipo As String)
        Dim bMsg As New Boolean
        Dim sMsg As New String(String.Empty)
        Dim oForm As New Almevik.FormDat002
        Dim oMFr001 As New FormMfr001
        Dim ret As New DialogResult
        Dim bF9 As Boolean
        Dim sInicio As New String(String.Empty)
        Dim sFinal As New String(String.Empty)

        Try
            EspelhoMFD = False
            If Not _bExecuta Then
                If VerificaThread() Then
                    _oMsg = New FrmShowAlert

                    _oMsg.lblMSG.Text = "Aguarde Verificando EspelhoMFD"
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    ret = _oMessage.SvMsgBox("Atenção", "Por Faixa de", MessageBoxIcon.Question, "Yes;No;Cancel;", "Data;COO;Cancelar;", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)
                    Select Case ret
                        Case DialogResult.Cancel
                            Exit Try
                        Case DialogResult.Yes
                            bMsg = True
                            Call oForm.ShowDialog(Me)
                            bF9 = Not oForm._bF9
                            If bF9 Then
                                sInicio = oForm.sDtInicio
                                sFinal = oForm.sDtFinal
                            End If
                        Case DialogResult.No
                            bMsg = False
                            oMFr001.Label6.Text = "COO"
                            Call oMFr001.ShowDialog(Me)
                            bF9 = Not oMFr001._bF9
                            If bF9 Then
                                sInicio = oMFr001._sInicio
                                sFinal = oMFr001._sFinal
                            End If
                    End Select

                    If bF9 Then
                        If _thExecuta.IsAlive Then _thExecuta.Abort()
                        _thExecuta = New Thread(AddressOf Gerar)

                        _thExecuta.Start(9 & ";" & stipo & ";" & bMsg & ";" & sInicio & ";" & sFinal & ";" & _sNroTerminal & ";")

                        Call Tela(_oMsg.lblMSG.Text, False)
                        Do While Not _bFinaliza
                            Thread.Sleep(5000)
                            If Not sMsg = "Aguarde" Then
                                sMsg = "Aguarde"
                            Else
                                sMsg = "Gerando Espelho MFD!"
                            End If
                            Tela(sMsg, False)
                        Loop
                    End If
                End If
            End If
        Catch ex As ThreadAbortException
            EspelhoMFD = False
        Catch ex As Exception
            Throw New Exception("Erro EspelhoMFD" & vbNewLine & ex.Message)
        Finally
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Worker job for code 9, with the same field layout as AC1704: key, date-range flag, start,
    ''' end, terminal. It writes a single file and signs it in place with AssinaturaEAD(..., True,
    ''' "").
    ''' </summary>
    Private Function ESPELHO(ByVal sParametro As String) As Boolean
        Dim sMfadicional As New String(String.Empty)
        Dim sNroSerie As New String(String.Empty)
        Dim sDir As New String(String.Empty)
        Dim sChave As New String(String.Empty)
        Dim sModulo As New String(String.Empty)
        Dim sPath As New String(String.Empty)
        Dim sChavePub As New String(String.Empty)

        Try
            ESPELHO = False
            Call Tela(String.Empty, False)
            If Not _bExecuta Then
                _bExecuta = True
                Dim sChave1 As String = Publicas.objSTR.RetString(sParametro, ";", 1)
                Dim bData As Boolean = Publicas.objSTR.RetString(sParametro, ";", 2)
                sMfadicional = Publicas.objSTR.RetString(sParametro, ";", 3)
                sNroSerie = Publicas.objSTR.RetString(sParametro, ";", 4)
                sModulo = Publicas.objSTR.RetString(sParametro, ";", 5)
                sDir = CurDir() & "\COTEPE\EspelhoMFD.txt"

                Tela("Gerando Espelho MFD!", True)
                ' The output path goes through key ESPELHO of section MENU FISCAL in ONLINE.INI:
                ' VarIni is called with mode RW while sDir holds the COTEPE default, and after
                ' generation sDir is written back with mode W.
                Call Publicas.objINI.VarIni("MENU FISCAL", "ESPELHO", sDir, CurDir() & "\ONLINE.INI", "RW")

                Call clsEAD.RetornarChaves(sChave, sChavePub)
                ESPELHO = ImpressoraFiscal.Fiscal.EspelhoMFD(sChave1, bData, sMfadicional, sNroSerie, sChavePub, sChave, sDir)

                Call Publicas.objINI.VarIni("MENU FISCAL", "ESPELHO", sDir, CurDir() & "\ONLINE.INI", "W")

                sPath = System.IO.Path.GetDirectoryName(sDir)
                If Not sPath = String.Empty Then Call Publicas.objAUX.AjeitaPath(sPath, "\")

                If ESPELHO Then
                    If clsEAD.AssinaturaEAD(sDir, True, "") Then
                        Call Mensagem("Arquivo " & sDir & " Gerado!")
                    Else
                        Call Mensagem("Não Foi Possível Assinar Arquivo " & sDir & "!")
                    End If
                Else
                    If Not ImpressoraFiscal.Fiscal._sbErro.ToString = String.Empty Then
                        Call Mensagem(ImpressoraFiscal.Fiscal._sbErro.ToString)
                    Else
                        Call Mensagem(String.Empty)
                    End If
                End If
                Tela("Finalizado", False)
                _bExecuta = False
            End If

        Catch ex As ThreadAbortException
            ESPELHO = False
        Catch ex As Exception
            Tela("Erro espelho", False)
            Mensagem(ex.Message)
            ESPELHO = False
            _bExecuta = False
            _bFinaliza = True
        End Try
    End Function

    Private Sub Executar(ByVal iTipo As Integer)
        Dim bTemFuncao As Boolean = False

        Try
            ' iTipo is a list index. The list is filled from Enum.GetValues, which orders by
            ' value, so an index equals its enum value only while the values are consecutive from
            ' 0. The literal codes the starters send to Gerar (0 LX, 1 LMF, 2 MF, 3 MFD, 4 AC
            ' 1704, 9 Espelho) must match those same values. Inserting or renumbering a member
            ' shifts every item below it.
            Select Case iTipo
                Case ClassFuncoes.enumMenuFiscal.Arq_AC_1704
                    ' COD_IMPRESSORA_FISCAL becomes the first field the worker reads: the key in
                    ' MF, MFD, AC1704 and ESPELHO, sSenha in LX and sAliq in LMF.
                    ArquivoAC1704(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)
                Case ClassFuncoes.enumMenuFiscal.Arq_MF
                    ArquivoMF(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)
                Case ClassFuncoes.enumMenuFiscal.Arq_MFD
                    ArquivoMFD(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)
                ' The two FISCO items differ only in the code passed, "LIX" or "LVIII", and
                ' FISCO_Enviar also chooses its no-pending wording from that code.
                Case ClassFuncoes.enumMenuFiscal.Envio_FISCO_ESTOQUE
                    'Inventario Mensal FISCO
                    Call FISCO_Enviar("LIX")
                Case ClassFuncoes.enumMenuFiscal.Envio_FISCO_REDUÇÃOZ
                    'Reducao Z FISCO
                    Call FISCO_Enviar("LVIII")
                Case ClassFuncoes.enumMenuFiscal.Espelho_MFD
                    EspelhoMFD(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)
                Case ClassFuncoes.enumMenuFiscal.Identificação_do_PAF_ECF
                    Identificacao(_drTerminal("COD_IMPRESSORA_FISCAL").ToString, _sNroTerminal)
                Case ClassFuncoes.enumMenuFiscal.LMF
                    GerarLMF(_drTerminal("COD_IMPRESSORA_FISCAL").ToString, _sNroTerminal)
                Case ClassFuncoes.enumMenuFiscal.LX
                    GerarLX(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)
                Case ClassFuncoes.enumMenuFiscal.Parametros_de_Configuracao
                    ' Perfil also receives the company's UF from Publicas.drEmpresa.
                    Call Perfil(_drTerminal("COD_IMPRESSORA_FISCAL").ToString, _sNroTerminal, Publicas.drEmpresa("UF").ToString)
                Case ClassFuncoes.enumMenuFiscal.Registros_do_PAF_ECF
                    Call RegistraPaf(_drTerminal("COD_IMPRESSORA_FISCAL").ToString, ProPublicas.sCodLoja, _sNroTerminal)
                Case ClassFuncoes.enumMenuFiscal.Tab_Indice_Tecnico_Producao
                    Call Indice()
                Case ClassFuncoes.enumMenuFiscal.Vendas_Identificadas_CPFCNPJ
                    'Vendas Identificadas
                    Call Venda_Identificada()
                Case ClassFuncoes.enumMenuFiscal.Bloco_X
                    'BLOCOX
                    Call BlocoX()
            End Select

            If bTemFuncao Then
                MessageBox.Show(Me, "Função Não Desenvolvida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' Only the inner message is kept; the list handlers show it in a message box.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when ClassFuncoes.FISCO_Enviar returns below 10. A return of exactly 0 shows
    ''' the no-pending-files notice, worded for Reducao Z when sFuncao is "LVIII" and for monthly
    ''' stock otherwise; other values show nothing here.
    ''' </summary>
    Private Function FISCO_Enviar(ByVal sFuncao As String) As Boolean
        Try
            Dim iRetorno As Integer = ClassFuncoes.FISCO_Enviar(Me, Publicas.drEmpresa("UF").ToString, sFuncao)

            FISCO_Enviar = iRetorno < 10

            If iRetorno = 0 Then
                Dim sMsg As String = String.Empty
                sMsg = "Nao Existe(m) Arquivo(s) Pendente(s)"

                If sFuncao = "LVIII" Then
                    sMsg = sMsg & " da Reducao Z do PAF-ECF"
                Else
                    sMsg = sMsg & " do Estoque Mensal do Estabelecimento"
                End If
                sMsg = sMsg & ", a Ser(em) Enviado(s)"

                MessageBox.Show(sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw New Exception("Erro FISCO_Enviar" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Entry point of every worker thread. The first field selects the job and sTipo is everything
    ''' after the first semicolon, so "0;17;003;" runs LX with "17;003;". Codes with no threaded job
    ''' only set sFuncao and return.
    ''' </summary>
    Private Sub Gerar(ByVal sParametro As String)
        Dim sFuncao As New String(String.Empty)
        Dim sTipo As New String(String.Empty)
        Try
            ' The code is parsed with CInt and converted to the enum; a non-numeric first field
            ' throws and is rethrown below while sFuncao is still empty.
            Dim ienum As ClassFuncoes.enumMenuFiscal = CInt(Publicas.objSTR.RetString(sParametro, ";", 1))
            sTipo = sParametro.Substring(sParametro.IndexOf(";") + 1, sParametro.Length - (sParametro.IndexOf(";") + 1))
            ' First call from the worker, so Tela goes through Invoke and completes only when the
            ' UI thread next pumps messages.
            Call Tela("Aguarde", False)
            Select Case ienum
                Case ClassFuncoes.enumMenuFiscal.Arq_AC_1704
                    sFuncao = "AC 1704"
                    Call AC1704(sTipo)
                Case ClassFuncoes.enumMenuFiscal.Arq_MF
                    sFuncao = "Arq. MF"
                    Call MF(sTipo)
                Case ClassFuncoes.enumMenuFiscal.Arq_MFD
                    sFuncao = "Arq. MFD"
                    Call MFD(sTipo)
                Case ClassFuncoes.enumMenuFiscal.Envio_FISCO_ESTOQUE
                    sFuncao = ""
                Case ClassFuncoes.enumMenuFiscal.Envio_FISCO_REDUÇÃOZ
                    sFuncao = ""
                Case ClassFuncoes.enumMenuFiscal.Espelho_MFD
                    sFuncao = "Arq. MFD"
                    Call ESPELHO(sTipo)
                Case ClassFuncoes.enumMenuFiscal.Identificação_do_PAF_ECF
                    sFuncao = ""
                Case ClassFuncoes.enumMenuFiscal.LMF
                    sFuncao = "LMF"
                    Call LMF(sTipo)
                Case ClassFuncoes.enumMenuFiscal.LX
                    sFuncao = "LX"
                    Call LX(sTipo)
                Case ClassFuncoes.enumMenuFiscal.Parametros_de_Configuracao
                    sFuncao = ""
                Case ClassFuncoes.enumMenuFiscal.Registros_do_PAF_ECF
                    sFuncao = ""
                Case ClassFuncoes.enumMenuFiscal.Tab_Indice_Tecnico_Producao
                    sFuncao = ""
                Case ClassFuncoes.enumMenuFiscal.Vendas_Identificadas_CPFCNPJ
                    sFuncao = ""
            End Select

        Catch ex As ThreadAbortException
        Catch ex As Exception
            Throw New Exception("Erro Gerar" & sFuncao & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starter for code 1. Unlike the other starters, it asks everything before showing the alert:
    ''' full or simplified reading (Yes is full), then a date or CRZ range, and any cancel returns
    ''' before a worker exists.
    ''' </summary>
    Private Sub GerarLMF(ByVal sTipo As String, ByVal sNroTerminal As String)
        Dim ret As New DialogResult
        Dim ret1 As New DialogResult
        Dim ofrm As New Almevik.FormDat002
        Dim sDtInicio As New String(String.Empty)
        Dim sDtFinal As New String(String.Empty)
        Dim sMsg As New String(String.Empty)
        Dim oFrmMFr001 As New FormMfr001

        Try
            ' Checking _bExecuta and VerificaThread first means a refused abort returns before any
            ' question is shown.
            If _bExecuta OrElse Not VerificaThread() Then Exit Sub
            ret = _oMessage.SvMsgBox("Atenção", "Leitura de Memória Fiscal", MessageBoxIcon.Question,
                                     "Yes;No;Cancel;", "Completa;Simplificada;Cancelar;", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)

            If Not ret = DialogResult.Cancel Then
                Dim bCompleta As Boolean = (ret = DialogResult.Yes)

                ret1 = _oMessage.SvMsgBox("Atenção", "Por Faixa de", MessageBoxIcon.Question,
                                        "Yes;No;Cancel;", "Data;CRZ;Cancelar;", Me, DialogResult.Yes, ContentAlignment.MiddleCenter)
                Dim bPorData As Boolean = (ret1 = DialogResult.Yes)
                Select Case ret1
                    Case DialogResult.Cancel
                        Exit Sub
                    Case DialogResult.Yes
                        Call ofrm.ShowDialog(Me)
                        If Not ofrm._bF9 Then
                            sDtInicio = ofrm.sDtInicio
                            sDtFinal = ofrm.sDtFinal
                        Else
                            Exit Sub
                        End If
                    Case DialogResult.No
                        Call oFrmMFr001.ShowDialog(Me)
                        If Not oFrmMFr001._bF9 Then
                            sDtInicio = oFrmMFr001._sInicio
                            sDtFinal = oFrmMFr001._sFinal
                        Else
                            Exit Sub
                        End If
                End Select

                _oMsg = New FrmShowAlert

                _oMsg.lblMSG.Text = "Gerando LMF"
                _oMsg.Show(Me)
                _oMsg.Refresh()

                If _thExecuta.IsAlive Then _thExecuta.Abort()
                _thExecuta = New Thread(AddressOf Gerar)

                ' Layout after the code: printer code, start, end, full flag, date flag, terminal,
                ' e.g. "1;17;0010;0020;True;False;003;" for a full reading over a CRZ range.
                _thExecuta.Start(1 & ";" & sTipo & ";" & sDtInicio & ";" & sDtFinal & ";" & bCompleta & ";" & bPorData & ";" & sNroTerminal & ";")

                Call Tela(_oMsg.lblMSG.Text, False)
                Do While Not _bFinaliza
                    Thread.Sleep(5000)
                    If Not sMsg = "Aguarde" Then
                        sMsg = "Aguarde"
                    Else
                        sMsg = "Gerando LMF!"
                    End If
                    Tela(sMsg, False)
                Loop

                Call Auxiliares.Auxiliar.FechaShow(_oMsg)
            End If

        Catch ex As Exception
            Throw New Exception("Erro " & vbNewLine & ex.Message)
        Finally
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Starter for code 0, with no range question: the worker string is "0;printer code;terminal;",
    ''' which LX reads as sSenha and terminal.
    ''' </summary>
    Private Function GerarLX(ByVal sTipo As String) As Boolean
        Dim sMsg As New String(String.Empty)

        Try
            GerarLX = False
            If Not _bExecuta Then
                If VerificaThread() Then
                    _oMsg = New FrmShowAlert

                    _oMsg.lblMSG.Text = "Aguarde Gerando LX!"
                    _oMsg.Show(Me)
                    _oMsg.Refresh()

                    If _thExecuta.IsAlive Then _thExecuta.Abort()
                    _thExecuta = New Thread(AddressOf Gerar)

                    _thExecuta.Start(0 & ";" & sTipo & ";" & _sNroTerminal & ";")

                    Call Tela(_oMsg.lblMSG.Text, False)
                    Do While Not _bFinaliza
                        Thread.Sleep(5000)
                        If Not sMsg = "Aguarde" Then
                            sMsg = "Aguarde"
                        Else
                            sMsg = "Gerando LX!"
                        End If
                        Tela(sMsg, False)
                    Loop
                End If
            End If
        Catch ex As ThreadAbortException
            GerarLX = False
        Catch ex As Exception
            Throw New Exception("Erro GerarLX" & vbNewLine & ex.Message)
        Finally
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Runs ClassFuncoes.IdentificacaoPAF on the UI thread with this form as owner; errors are
    ''' rethrown with the bare message.
    ''' </summary>
    Private Function Identificacao(ByVal sTipo As String, ByVal sTerminal As String) As Boolean
        Try
            Identificacao = ClassFuncoes.IdentificacaoPAF(Me, sTipo, sTerminal)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs ClassFuncoes.Kit on the UI thread with this form as owner, wrapping any error with
    ''' "Erro Indice".
    ''' </summary>
    Private Function Indice() As Boolean
        Try
            Indice = ClassFuncoes.Kit(Me)
        Catch ex As Exception
            Throw New Exception("Erro Indice" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Worker job for code 1. The two flags choose among four printer calls: a date range goes to
    ''' MemoriaFiscal with the terminal, a CRZ range to MemoriaFiscalReducao without it, and the
    ''' last argument is True exactly when the reading is not complete.
    ''' </summary>
    Private Function LMF(ByVal sParametro As String) As Boolean
        Dim sAliq As New String(String.Empty)
        Dim sDtI As New String(String.Empty)
        Dim sDtF As New String(String.Empty)
        Dim sTermianl As New String(String.Empty)

        Try
            LMF = False
            If Not _bExecuta Then
                _bExecuta = True
                Call Tela("Gerando LMF", True)
                sAliq = Publicas.objSTR.RetString(sParametro, ";", 1)
                sDtI = Publicas.objSTR.RetString(sParametro, ";", 2)
                sDtF = Publicas.objSTR.RetString(sParametro, ";", 3)
                Dim bCompleta As Boolean = Publicas.objSTR.RetString(sParametro, ";", 4)
                Dim bPorData As Boolean = Publicas.objSTR.RetString(sParametro, ";", 5)
                sTermianl = Publicas.objSTR.RetString(sParametro, ";", 6)

                If bCompleta Then
                    If bPorData Then
                        LMF = ImpressoraFiscal.Fiscal.MemoriaFiscal(sAliq, sTermianl, sDtI, sDtF, False)
                    Else
                        LMF = ImpressoraFiscal.Fiscal.MemoriaFiscalReducao(sAliq, sDtI, sDtF, False)
                    End If
                Else
                    If bPorData Then
                        LMF = ImpressoraFiscal.Fiscal.MemoriaFiscal(sAliq, sTermianl, sDtI, sDtF, True)
                    Else
                        LMF = ImpressoraFiscal.Fiscal.MemoriaFiscalReducao(sAliq, sDtI, sDtF, True)
                    End If
                End If

                ' Only a non-empty _sbErro is shown, so a failure with no error text ends without
                ' a message.
                If Not LMF Then
                    If Not ImpressoraFiscal.Fiscal._sbErro.ToString = String.Empty Then
                        Call Mensagem(ImpressoraFiscal.Fiscal._sbErro.ToString)
                    End If
                End If
                Tela("Finalizando", False)
                _bExecuta = False
            End If
        Catch ex As ThreadAbortException
            LMF = False
        Catch ex As Exception
            Tela("Erro LMF", False)
            Mensagem(ex.Message)
            LMF = False
            _bExecuta = False
            _bFinaliza = True
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Worker job for code 0. sParametro is typed Object, but it only ever arrives as the String
    ''' that GerarLX built and Gerar stripped.
    ''' </summary>
    Private Function LX(ByVal sParametro As Object) As Boolean
        'Leitura X
        Dim sSenha As New String(String.Empty)
        Dim sNroTerminal As New String(String.Empty)

        Try
            LX = False
            If Not _bExecuta Then
                _bExecuta = True
                Call Tela("Gerando LX", True)
                sSenha = Publicas.objSTR.RetString(sParametro, ";", 1)
                sNroTerminal = Publicas.objSTR.RetString(sParametro, ";", 2)

                LX = ImpressoraFiscal.Fiscal.Leiturax(sSenha, sNroTerminal)
                If Not LX Then
                    If Not ImpressoraFiscal.Fiscal._sbErro.ToString = String.Empty Then
                        Call Mensagem(ImpressoraFiscal.Fiscal._sbErro.ToString)
                    End If
                End If
                Call Tela("Finalizando", False)
                _bExecuta = False
            End If
        Catch ex As ThreadAbortException
            LX = False
        Catch ex As Exception
            Tela("Erro LX", False)
            Mensagem(ex.Message)
            LX = False
            _bExecuta = False
            _bFinaliza = True
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Shows an information box owned by this form. From the worker it re-enters itself through
    ''' Invoke, which blocks until the operator closes the box, so the worker does not continue past
    ''' its own messages.
    ''' </summary>
    Private Sub Mensagem(ByVal sMsg As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New _dlMsg(AddressOf Mensagem)
                Me.Invoke(d, New Object() {sMsg})
            Else
                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw New Exception("Erro Mensagem" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Worker job for code 2, with fields key and terminal. It writes ArquivoMF.BIN under COTEPE
    ''' and, once signed, a sibling ArquivoMF.TXT holding "EAD" followed by sChvPublica as it stands
    ''' after the AssinaturaEAD call.
    ''' </summary>
    Private Function MF(ByVal sParametro As String) As Boolean
        Dim sArquivo As New String(String.Empty)
        Dim sNroTerminal As New String(String.Empty)
        Dim sPath As New String(String.Empty)
        Dim objGrava As StreamWriter = Nothing
        Dim sNomeasc As New String(String.Empty)
        Dim sChvPublica As New String(String.Empty)

        Try
            MF = False
            Call Tela(String.Empty, False)
            If Not _bExecuta Then
                _bExecuta = True
                Call Tela("Gerando Arquivo", True)
                Dim sChave As String = Publicas.objSTR.RetString(sParametro, ";", 1)
                sNroTerminal = Publicas.objSTR.RetString(sParametro, ";", 2)
                sArquivo = CurDir() & "\COTEPE\ArquivoMF.BIN"
                sPath = System.IO.Path.GetDirectoryName(sArquivo)
                If Not sPath = String.Empty Then Call Publicas.objAUX.AjeitaPath(sPath, "\")

                MF = ImpressoraFiscal.Fiscal.ArquivoMF(sChave, sArquivo)
                ' Here the _sbErro text is shown even when it is empty.
                If Not MF Then 'se ocorrer erro na geracao do arquivo.
                    Call Mensagem(ImpressoraFiscal.Fiscal._sbErro.ToString)

                ElseIf clsEAD.AssinaturaEAD(sArquivo, False, sChvPublica) Then
                    ' GetDirectoryName returns the folder without a trailing separator, so the
                    ' folder goes through AjeitaPath with "\" before the base name and ".TXT" are
                    ' appended.
                    sNomeasc = System.IO.Path.GetDirectoryName(sArquivo)
                    Call Publicas.objAUX.AjeitaPath(sNomeasc, "\")
                    sNomeasc = sNomeasc & System.IO.Path.GetFileNameWithoutExtension(sArquivo) + ".TXT"
                    ' FileMode.Create replaces an earlier .TXT, and Encoding.Default writes in the
                    ' system's ANSI code page.
                    objGrava = New StreamWriter(New FileStream(sNomeasc, FileMode.Create), Encoding.Default)
                    objGrava.Write("EAD" & sChvPublica)
                    ' Closed here so the file is complete before the success message; the Finally
                    ' closes it again only if Write threw, and a second Close does nothing.
                    objGrava.Close()

                    Call Mensagem("Arquivo " & sArquivo & " Gerado!")
                Else
                    Call Mensagem("Não Foi Possível Assinar Arquivo " & sArquivo & "!")
                End If
                Tela("Finalizando", False)
                _bExecuta = False
            End If
        Catch ex As ThreadAbortException
            MF = False
        Catch ex As Exception
            Tela("Erro MF", False)
            Mensagem(ex.Message)
            MF = False
            _bExecuta = False
            _bFinaliza = True
        Finally
            If Not objGrava Is Nothing Then objGrava.Close()
        End Try
    End Function

    ''' <summary>
    ''' Worker job for code 3, with fields key, date-range flag, start and end (read into
    ''' sMfadicional and sNroSerie); the terminal field is not read. The output is ArquivoMFD.BIN
    ''' plus ArquivoMFD.TXT with the "EAD" line, as in MF.
    ''' </summary>
    Private Function MFD(ByVal sParametro As String) As Boolean
        Dim sArquivo As New String(String.Empty)
        Dim sMfadicional As New String(String.Empty)
        Dim sNroSerie As New String(String.Empty)
        Dim sPath As New String(String.Empty)
        Dim objGrava As StreamWriter = Nothing
        Dim bData As Boolean
        Dim sLinha As New String(String.Empty)

        Try
            MFD = False
            Call Tela(String.Empty, False)
            If Not _bExecuta Then
                _bExecuta = True
                'Arquivos MFD
                Dim sChave As String = Publicas.objSTR.RetString(sParametro, ";", 1)
                bData = Publicas.objSTR.RetString(sParametro, ";", 2)
                sMfadicional = Publicas.objSTR.RetString(sParametro, ";", 3)
                sNroSerie = Publicas.objSTR.RetString(sParametro, ";", 4)
                sArquivo = CurDir() & "\COTEPE\ArquivoMFD.BIN"
                Tela("Gerando Arquivo MFD!", True)

                MFD = ImpressoraFiscal.Fiscal.ArquivoMFD(sChave, bData, sMfadicional, sNroSerie, sArquivo)
                sPath = System.IO.Path.GetDirectoryName(sArquivo)
                If Not sPath = String.Empty Then Call Publicas.objAUX.AjeitaPath(sPath, "\")

                If MFD Then
                    ' sLinha starts empty and is written after "EAD" into the .TXT once
                    ' AssinaturaEAD returns True.
                    If clsEAD.AssinaturaEAD(sArquivo, False, sLinha) Then
                        Dim sNomeasc As String = System.IO.Path.GetDirectoryName(sArquivo)
                        Call Publicas.objAUX.AjeitaPath(sNomeasc, "\")
                        sNomeasc = sNomeasc & System.IO.Path.GetFileNameWithoutExtension(sArquivo) + ".TXT"
                        objGrava = New StreamWriter(New FileStream(sNomeasc, FileMode.Create), Encoding.Default)
                        objGrava.Write("EAD" & sLinha)
                        objGrava.Close()
                        Call Mensagem("Arquivo " & sArquivo & " Gerado!")
                    Else
                        Call Mensagem("Não Foi Possível Assinar Arquivo " & sArquivo & "!")
                    End If
                Else 'se ocorrer erro na geracao do arquivo.
                    If Not ImpressoraFiscal.Fiscal._sbErro.ToString = String.Empty Then
                        Call Mensagem(ImpressoraFiscal.Fiscal._sbErro.ToString)
                    Else
                        Call Mensagem(String.Empty)
                    End If
                End If

                Tela("Finalizado", False)
                _bExecuta = False
            End If
        Catch ex As ThreadAbortException
            MFD = False
        Catch ex As Exception
            Tela("Erro MFD", False)
            Mensagem(ex.Message)
            MFD = False
            _bExecuta = False
            _bFinaliza = True
        Finally
            If Not objGrava Is Nothing Then objGrava.Close()
        End Try
    End Function

    ''' <summary>
    ''' Setup runs in Shown, after the form is visible. Without ProPublicas._bPaf, or when
    ''' VerDadosInicial fails, the form closes; otherwise the terminal is resolved, the title
    ''' extended and the menu filled.
    ''' </summary>
    Private Sub MenuFiscal_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim oDt As New System.Data.DataTable
        Dim sNroTerminal As New String(String.Empty)

        Try
            If ProPublicas._bPaf Then

                If ProPublicas.VerDadosInicial(Me, _strDados, _oComando.Connection, False, False, ProPublicas.sCodLoja, True, True, False, CType(0, Auxiliar.TipoConexao), False) Then

                    ' Lookup order: a value preset in _sNroTerminal, then the Terminal key in
                    ' online.ini, then the interactive FormPesquisa. A code from the first two is
                    ' checked against the database.
                    If _sNroTerminal = String.Empty Then
                        'TERMINAL DE VENDAS
                        Call Publicas.objINI.VarInis("MENU FISCAL", "Terminal", sNroTerminal, CurDir() & "\online.ini", "R")
                        _sNroTerminal = sNroTerminal
                    End If

                    If _sNroTerminal = String.Empty Then
                        'TERMINAL DE VENDAS
                        If VerificaImpressora() Then
                            _sNroTerminal = _drTerminal("COD_TERMINAL").ToString
                            _sDscTerminal = _drTerminal("DSC_TERMINAL").ToString
                        Else
                            MessageBox.Show(Me, "Terminal Fiscal Não Encontrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' Close does not stop the calling method, so the statements after Sair
                            ' still run.
                            Call Sair()
                        End If
                    Else
                        'CADASTRO TERMINAL
                        _oComando.CommandText = ClassComando.Terminal(ProPublicas.sCodLoja, _sNroTerminal)
                        ' Only the first row of the Terminal query is used; an empty result or
                        ' failed read is reported as an unregistered terminal.
                        If _oAdo.GenericReadSql(oDt, _oComando, "Terminal", Nothing, True) AndAlso oDt.Rows.Count > 0 Then
                            _drTerminal = oDt.Rows(0)
                            _sNroTerminal = _drTerminal("COD_TERMINAL").ToString
                            _sDscTerminal = _drTerminal("DSC_TERMINAL").ToString
                        Else
                            MessageBox.Show(Me, "Terminal Não Cadastrado: " & _sNroTerminal & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Call Sair()
                        End If
                    End If

                    If Not _sNroTerminal.Trim = String.Empty AndAlso
                        Not _sDscTerminal.Trim = String.Empty Then

                        Me.Text = Me.Text & " " & _sNroTerminal & " (" & _sDscTerminal & ")"

                    End If

                    For Each enVar As ClassFuncoes.enumMenuFiscal In [Enum].GetValues(GetType(ClassFuncoes.enumMenuFiscal))
                        ' Each item shows GetEnumDescription's text for the member, and its
                        ' position is what Executar later receives.
                        MenuListBox.Items.Add(ClassFuncoes.GetEnumDescription(enVar))
                    Next

                    MenuListBox.Select()
                    MenuListBox.SelectedIndex = 0
                Else
                    Call Sair()
                End If

            Else
                Call Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MenuFiscal_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function Perfil(ByVal sTipo As String, ByVal sTerminal As String, ByVal sUf As String) As Boolean
        Try
            Perfil = ClassFuncoes.PerfilPAF(Me, sTipo, sTerminal, sUf)
        Catch ex As Exception
            Throw New Exception("Erro Indice" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Collects a period and a stock scope on the UI thread, then calls ClassFuncoes.RegistroPaf.
    ''' The start gets " 00:00:00" and the end " 23:59:59", so both end days are covered whole.
    ''' </summary>
    Private Function RegistraPaf(ByVal sTipo As String, ByVal sCodLoja As String, ByVal sTerminal As String) As Boolean
        'REGISTRO DO PAF-ECF
        Dim oFormData As New Almevik.FormDat002
        Dim oForm As New FormPsqProduto
        Dim sDtI As New String(String.Empty)
        Dim sDtF As New String(String.Empty)
        Dim sCodProd As New String(String.Empty)
        Dim ret As New DialogResult
        Dim oMsg As SMessages = New SMessages

        Try
            RegistraPaf = False
            Call oFormData.ShowDialog(Me)
            If Not oFormData._bF9 Then
                sDtI = oFormData.sDtInicio & " " & "00:00:00"
                sDtF = oFormData.sDtFinal & " " & "23:59:59"

                ' Parcial (No, the default) asks for one product in FormPsqProduto, and Total (OK)
                ' leaves sCodProd empty. Cancel, or leaving the product search, returns False
                ' without calling RegistroPaf.
                ret = oMsg.SvMsgBox("Atenção", "Estoque?", MessageBoxIcon.Information,
                        "No;OK;Cancel;", "Parcial;Total;Cancelar;", Me, DialogResult.No, ContentAlignment.MiddleCenter)
                Select Case ret
                    Case DialogResult.Cancel
                        Exit Try
                    Case DialogResult.No
                        Call oForm.ShowDialog(Me)
                        If Not oForm._bSair Then
                            sCodProd = oForm._sCodProd
                        Else
                            Exit Try
                        End If
                    Case DialogResult.OK
                        'Total
                End Select

                RegistraPaf = ClassFuncoes.RegistroPaf(Me, sTipo, sCodLoja, sTerminal, sDtI, sDtF, sCodProd, String.Empty, True, True, False)
            End If
        Catch ex As Exception
            Throw New Exception("Erro " & vbNewLine & ex.Message)
        End Try
    End Function

    Private Sub Sair()
        Try
            Call Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The one place where the alert and the finish flag change. From the worker it re-enters
    ''' itself on the UI thread; there it pumps pending messages, updates or replaces the alert,
    ''' forwards the alert's Esc, then sets _bFinaliza once _thExecuta is no longer alive and hands
    ''' the alert to FechaShow.
    ''' </summary>
    Private Sub Tela(ByVal sMsg As String, ByVal bInicio As Boolean)
        Try
            If Me.InvokeRequired Then
                Dim d As New _dlTela(AddressOf Tela)
                Me.Invoke(d, New Object() {sMsg, bInicio})
            Else

                ' DoEvents is what lets queued Invoke calls from the worker, and operator input,
                ' run while a starter's loop would otherwise be sleeping.
                Application.DoEvents()
                Me.Refresh()

                If Not sMsg = String.Empty Then
                    ' With bInicio True the old alert goes to FechaShow and a new one is shown
                    ' with sMsg; otherwise only the label text changes.
                    If bInicio Then
                        Auxiliares.Auxiliar.FechaShow(_oMsg)

                        _oMsg = New FrmShowAlert

                        _oMsg.lblMSG.Text = sMsg
                        _oMsg.Show(Me)
                    Else
                        _oMsg.lblMSG.Text = sMsg
                    End If

                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' The alert's _bEsc goes through the form's Escape case, which aborts without
                    ' asking, but only while _bExecuta is True.
                    If _oMsg._bEsc Then Call MenuFiscal_KeyDown(New Object, New KeyEventArgs(Keys.Escape))
                End If

                ' When the worker calls Tela it is itself still alive, so only the UI thread's own
                ' calls can detect the end here.
                If Not _thExecuta.IsAlive Then
                    _bFinaliza = True
                End If
                If _bFinaliza Then
                    Call Auxiliares.Auxiliar.FechaShow(_oMsg)
                End If
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Tela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Turns FormPaf022's period into a whole month on the UI thread: sDtI is the period plus "01"
    ''' and sDtF the period plus the month's day count, so a 30-day month ends in "30".
    ''' </summary>
    Private Sub Venda_Identificada()
        Dim sDtI As New String(String.Empty)
        Dim sDtF As New String(String.Empty)
        Dim sMesAno As New String(String.Empty)
        Dim sCnpgCpf As New String(String.Empty)

        Dim oForm As New FormPaf022

        Try
            Call oForm.ShowDialog(Me)
            If Not oForm._bSair Then
                sDtI = oForm._sPeriodo & "01"
                sMesAno = CStr(Date.DaysInMonth(_oData.SToD(sDtI).Year, _oData.SToD(sDtI).Month))
                sMesAno = oForm._sPeriodo & sMesAno

                sDtF = sMesAno
                sCnpgCpf = oForm._sCnpgCpf

                Call ClassFuncoes.VdaCpf(Me, sDtI, sDtF, sCnpgCpf, _sNroTerminal)
            End If

        Catch ex As Exception
            Throw New Exception("Erro Venda_Identificada" & vbNewLine & ex.Message)
        End Try
    End Sub

#Region "Thread"

    ''' <summary>
    ''' Stops the current worker. With bMsg True it asks first, and a No returns False and sets
    ''' _bExecuta back to True after VerificaThread cleared it; with False, as from Escape, it
    ''' aborts at once.
    ''' </summary>
    Private Function ParaThread(ByVal bMsg As Boolean) As Boolean
        ' Despite its name this is a Boolean, True only when Abort was called, so a call with no
        ' live worker changes no flags.
        Dim sMsg As Boolean

        Try
            ParaThread = True
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)

            ' A "Cancelando" alert is shown even when no worker is alive, and Finally hands it to
            ' FechaShow again.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Cancelando Geração de Arquivo!"
            _oMsg.Show(Me)
            _oMsg.Refresh()
            If _thExecuta.IsAlive Then
                Dim bRet As Boolean = False
                If bMsg Then
                    bRet = MessageBox.Show(Me, "Geração de Arquivo em Andamento. Finaliza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes
                Else
                    bRet = True
                End If
                If bRet Then
                    _thExecuta.Abort()
                    sMsg = True
                    ' The one-second sleep gives the aborted worker time to unwind. Clearing
                    ' _bExecuta and setting _bFinaliza afterwards lets the polling loop exit on
                    ' its next Tela call.
                    Thread.Sleep(1000)
                Else
                    ParaThread = False
                    If Not _bExecuta Then _bExecuta = True
                End If
            End If
            If ParaThread Then
                If sMsg Then
                    _bExecuta = False
                    _bFinaliza = True
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro ParaThread" & vbNewLine & ex.Message)
        Finally
            Call Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    Private Function VerificaThread() As Boolean
        Try
            VerificaThread = True
            If Me.InvokeRequired Then
                Dim d As New _dlThread(AddressOf VerificaThread)
                Me.Invoke(d)
            Else
                ' _bFinaliza True means a previous run ended or was stopped, and a live worker
                ' means a run in progress. ParaThread then makes
                ' sure no worker is alive, asking the user if one is. Only after that is
                ' _bFinaliza cleared, so the next polling loop waits for the new worker. Before
                ' the first run _bFinaliza is False and ParaThread is skipped.
                _bExecuta = False
                If _bFinaliza OrElse _thExecuta.IsAlive Then
                    VerificaThread = ParaThread(True)
                End If
                If VerificaThread AndAlso _bFinaliza Then
                    _bFinaliza = False
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaThread" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Lets the operator pick the terminal in FormPesquisa over this form's connection. _drTerminal
    ''' is reset first, so closing the search without a row returns False.
    ''' </summary>
    Private Function VerificaImpressora() As Boolean
        Dim oFrm As New FormPesquisa
        Try
            VerificaImpressora = False
            _drTerminal = Nothing

            oFrm._oConexao = _oComando.Connection
            Call oFrm.ShowDialog(Me)

            If Not oFrm._drPesquisa Is Nothing Then _drTerminal = oFrm._drPesquisa

            VerificaImpressora = Not _drTerminal Is Nothing

        Catch ex As Exception
            Throw New Exception("Erro VerificaImpressoa" & vbNewLine & ex.Message)
        End Try
    End Function

    Private Sub FormMenuFiscal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub MenuListBox_KeyDown(sender As Object, e As KeyEventArgs) Handles MenuListBox.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    e.Handled = True
                    ' Enter runs the selected item the same way a double-click does.
                    Executar(MenuListBox.SelectedIndex)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MenuListBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Escape aborts a running job without confirmation, while F9 goes through F9Button_Click and
    ''' so asks before stopping a job and closing.
    ''' </summary>
    Private Sub MenuFiscal_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape
                    If _bExecuta Then Call ParaThread(False)
                Case Keys.F9
                    Call F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MenuFiscal_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "DELEGATE"

    ''' <summary>
    ''' Delegates that let Tela, Mensagem and VerificaThread re-enter themselves on the UI thread
    ''' through Invoke.
    ''' </summary>
    Delegate Sub _dlTela(ByVal sMsg As String, ByVal bInicio As Boolean)
    Delegate Sub _dlMsg(ByVal sMsg As String)
    Delegate Sub _dlThread()

#End Region

End Class
