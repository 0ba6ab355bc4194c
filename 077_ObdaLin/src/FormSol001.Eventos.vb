' Runs the main form's lifecycle and the worker threads behind it. Load reads the HIDE setting and
' the online state. Shown then uses the command-line arguments and the VerBancos result to choose
' a path: record the closing date and close, refresh tax data, or register this machine in
' OBDALIN.INI and start Timer1 and the eCommerce and integration workers. Geral runs on _thGeral
' and refreshes cash data from the server clock, spacing its runs through _dateAtuAlt. Inicializar
' and LimpaDados stop Timer1 and the threads, run a confirmed action, and then restart them, while
' FormClosing stops everything and brings it back if the close is refused.
Imports System.IO
Imports System.Threading
Imports System.ServiceModel
Imports Almevik.ProPublicas
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Integracao
Imports System.Xml.Serialization
Imports clseCommerce
Imports Conexao


Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stops Timer1, aborts _thGeral and _thVerifica and pauses the other workers before Fechar is
    ''' asked. If Fechar refuses while _bSenha is set, the close is cancelled and all work is
    ''' brought back.
    ''' </summary>
    Private Sub FormSol001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim sData As String = String.Empty

        Try
            ' Holds the timer state from before this handler, so a cancelled close can restore it
            ' when the databases match.
            Dim bTimer As Boolean = Timer1.Enabled

            If Timer1.Enabled Then
                Timer1.Enabled = False
            End If

            If _thGeral.IsAlive Then
                _thGeral.Abort()
            End If

            If _thVerifica.IsAlive Then
                _thVerifica.Abort()
            End If

            PauseResumeStopOutrasTH("P")

            If Me._bSenha Then
                If Not Fechar() Then
                    e.Cancel = True

                    ' When the databases differ, the timer is switched back on whatever its
                    ' earlier state was; when they match, the earlier state is restored.
                    If Not _bMesmoBco Then
                        Timer1.Enabled = True
                    Else
                        Timer1.Enabled = bTimer
                    End If
                End If
            End If

            ' The other workers get "S" only when the form really closes; a cancelled close
            ' rebuilds and restarts them through IniciarOutrasTH.
            If Not e.Cancel Then
                PauseResumeStopOutrasTH("S")
            Else
                IniciarOutrasTH()
            End If

            ' A normal run deletes only this machine's key, which Shown wrote under Maquinas. A
            ' run with arguments writes DTA_FATURAMENTO_ANTERIOR as the Fechamento Data setting
            ' over the online connection, then deletes the whole Maquinas section.
            If My.Application.CommandLineArgs.Count = 0 Then
                objINI.DelChave("Maquinas", _sMaquina, CurDir() & "\OBDALIN.INI")
            Else
                If drEmpresa IsNot Nothing Then
                    sData = _oData.DToST(drEmpresa.Item("DTA_FATURAMENTO_ANTERIOR"), False)
                    Configuracao(Me, "Fechamento", "Data", sData, ConfiguracaoEnum.ConfiguracaoInt, String.Empty, sCodLoja, Auxiliar.TipoConexao.Online, "W")
                End If

                objINI.DelSecao("Maquinas", CurDir() & "\OBDALIN.INI")
            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            Mensagem("FormSol001_FormClosing" & vbCrLf & ex.Message, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the starting flags and checks the cash state before Shown chooses a startup path.
    ''' </summary>
    Private Sub FormSol001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim sHide As New String(String.Empty)

        Try

            AvisoTextBox.Text = "Verificando Solicitações." & vbCrLf

            ' sHide is preset to "S" before VarIni is called in "RW" mode, and its value
            ' afterwards decides whether the form starts hidden.
            sHide = "S"
            objINI.VarIni("GERAL", "HIDE", sHide, CurDir() & "\OBDALIN.INI", "RW")

            _bVerifica = True

            If sHide.ToUpper = "S" Then
                Me.Hide()
            Else
                Me.WindowState = FormWindowState.Normal
            End If

            _bQui = False

            _bOnline = False
            ' Only a run without arguments checks the online state and requires a store code. An
            ' empty sCodLoja shows a message and closes the form with _bFechamento and _bSenha
            ' set.
            If My.Application.CommandLineArgs.Count <= 0 Then
                _bOnline = VerOn(_oComandoOnline, True)

                If Not sCodLoja.ToString = String.Empty Then
                    _sVersao = "VERSÃO 2.0 01/04/2024"
                Else
                    MessageBox.Show(Me, "Não Existe Código de Loja Configurado.", "Atenção", MessageBoxButtons.OK)
                    _bFechamento = True
                    _bSenha = True
                    Me.Close()
                End If
            End If

            _bSair = False
            _bFechar = False

            _bFechamento = False


            ' Setting _dateAtuAlt to now means the first Geral run works at once, because Geral
            ' acts only once _dateAtuAlt is earlier than the current time.
            _dateAtuAlt = DateTime.Now

            ClassLocal.VerCaixa(ClassLocal._oConexaoIxrovel, ClassLocal._oComandoIxrovel, False)

        Catch ex As ThreadAbortException

        Catch ex As Exception
            Mensagem("FormSol001_Load" & vbCrLf & ex.Message, True, False)
        End Try
    End Sub

    Private Sub FormSol001_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim sData As New String(String.Empty)
        Dim sDtaImp As New String(String.Empty)
        Dim sMsg As New String(String.Empty)
        Dim alFiles As New ArrayList
        Dim dt As New DataTable
        Dim dtAux As New DataTable
        Dim bJaEx As Boolean
        Dim sHB As New String(String.Empty)
        Dim sHBaux As New String(String.Empty)
        ' sHB records the outcome of the startup path. "F" means nothing was started, "V" means
        ' the same-database path ran, and "S" means this machine registered as the active
        ' instance. Only a value other than "F" reaches IniciarOutrasTH.
        sHB = "F"
        Try
            bJaEx = False

            _sMaquina = My.Computer.Name

            ' _bMesmoBco chooses between the tax-refresh path and the single-instance path, and
            ' FormClosing reads it again when a close is cancelled.
            _bMesmoBco = VerBancos()

            ' With arguments the form never stays open. When the first argument is "F" and the
            ' Maquinas section has at least one entry, it writes the closing date to the local
            ' configuration, shows an alert for 10 seconds and closes without asking Fechar.
            If My.Application.CommandLineArgs.Count > 0 Then
                objINI.oldLerSecao("Maquinas", alFiles, CurDir() & "\OBDALIN.INI", True)

                If My.Application.CommandLineArgs.Item(0).ToString.ToUpper = "F" Then
                    If alFiles.Count > 0 Then
                        If VerificaIp() Then
                            VerOn(_oComandoOnline, False)
                            ' sData is set only when VerificaIp succeeds; otherwise an empty
                            ' string is written as the date.
                            sData = _oData.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False)
                        End If
                        Configuracao(Me, "Fechamento", "Data", sData, ConfiguracaoEnum.ConfiguracaoInt, String.Empty, sCodLoja, Auxiliar.TipoConexao.Local, "W")
                        _bFechamento = True
                        _sMsg = New FrmShowAlert
                        _sMsg.lblMSG.Text = "Fechando ObdaLin"
                        _sMsg.Show()
                        _sMsg.lblMSG.Refresh()
                        _sMsg.Refresh()
                        Thread.Sleep(10000)
                    End If
                End If
                _bSenha = False
                Me.Close()
            Else
                If _bMesmoBco Then
                    _sMsg = New FrmShowAlert
                    _sMsg.lblMSG.Text = "Verificando Conexao Local."
                    _sMsg.Show(Me)
                    _sMsg.lblMSG.Refresh()
                    _sMsg.Refresh()
                    _bOnline = VerOn(_oComandoOnline, False)
                    If _bOnline Then
                        ' Reads this store's DTA_IMPOSTO and the server's current time from
                        ' TB_DOWN. sCodLoja is placed straight into the SQL text.
                        _oComandoOnline.CommandText = " SELECT " & vbCrLf &
                                                      " DTA_IMPOSTO, " & vbCrLf &
                                                      " GETDATE() as DTA_ATUAL " & vbCrLf &
                                                      " FROM TB_DOWN " & vbCrLf &
                                                      " WHERE " & vbCrLf &
                                                      " COD_LOJA = '" & sCodLoja & "'"

                        _sMsg.lblMSG.Text = "Verificando Atualização de Imposto !"
                        _sMsg.lblMSG.Refresh()
                        _sMsg.Refresh()
                        If _oAdo.GenericReadSql(dtAux, _oComandoOnline, "Imposto", Nothing, True) Then
                            If dtAux.Rows.Count > 0 Then
                                ' A null DTA_IMPOSTO leaves sDtaImp empty. sData is never assigned
                                ' on this path, so AtuImposto always receives an empty first
                                ' argument, the server date, and sDtaImp.
                                If Not dtAux.Rows(0).Item("DTA_IMPOSTO") Is DBNull.Value Then
                                    sDtaImp = _oData.DToST(dtAux.Rows(0).Item("DTA_IMPOSTO"), False)
                                End If

                                _sMsg.lblMSG.Text = "Atualizando Imposto !"
                                _sMsg.lblMSG.Refresh()
                                _sMsg.Refresh()
                                Call AtuImposto(sData, _oData.DToST(dtAux.Rows(0).Item("DTA_ATUAL"), False), sDtaImp)
                            End If
                        End If
                    Else
                        _sMsg.lblMSG.Text = "Não Foi Possível Conectar ao Banco de Dados Para Atualização de Imposto!"
                        _sMsg.lblMSG.Refresh()
                        _sMsg.Refresh()
                        Thread.Sleep(10000)
                    End If
                    ' "V" is set whether or not the connection worked, so the worker threads are
                    ' still tried after a failed tax refresh.
                    sHB = "V"
                Else
                    ' VerOpen reports whether another instance is active and fills sHBaux with
                    ' text shown in the warning. With no IP configured, the form closes before any
                    ' registration.
                    Dim bOnline As Boolean = VerificaIp()
                    bJaEx = VerOpen(sHBaux)
                    If bOnline Then
                        If Not bJaEx Then
                            sHB = "S"
                            Timer1.Enabled = True
                            ' Registers this machine under Maquinas with "S"; FormClosing removes
                            ' this key on a normal close.
                            objINI.VarIni("Maquinas", _sMaquina, "S", CurDir() & "\OBDALIN.INI", "RW")
                        Else
                            If Not sHBaux = String.Empty Then
                                MessageBox.Show("Já Existe Obdalin Ativo Em Outra Maquina: " & vbCrLf & sHBaux, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                MessageBox.Show("Já Existe Obdalin Ativo.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                            _bFechamento = True
                            _bSenha = True
                            Me.Close()
                        End If
                    Else
                        MessageBox.Show("Não Existe Configuração De Ip Para Online.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _bSenha = False
                        Me.Close()
                    End If
                End If

                ' If IniciarOutrasTH leaves neither worker running, a same-database run has
                ' nothing left to do, so it shows a notice for 10 seconds and closes. On the "S"
                ' path the form stays open and runs on Timer1.
                If Not sHB = "F" Then
                    If Not IniciarOutrasTH() Then
                        If sHB = "V" Then
                            Timer1.Enabled = False
                            _sMsg.lblMSG.Text = "Banco Local e Remoto Iguais"
                            _sMsg.lblMSG.Refresh()
                            _sMsg.Refresh()
                            Thread.Sleep(10000)
                            _bFechamento = True
                            _bSenha = True
                            Me.Close()
                        End If
                    End If
                End If
            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            Mensagem("FormSol001_Shown" & vbCrLf & ex.Message, True, False)
        Finally
            ' Closes whatever alert a path left open, including after an exception.
            If _sMsg IsNot Nothing AndAlso _sMsg.Visible Then
                _sMsg.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on _thGeral and does nothing until _dateAtuAlt has passed. When online, it reads the
    ''' refresh interval and the server date, checks the billing date, calls AtuCaixa, stores the
    ''' date and schedules the next run.
    ''' </summary>
    Private Sub Geral()

        Dim sData As New String(String.Empty)
        Dim sHora As New String(String.Empty)
        Dim sAux As New String(String.Empty)

        Dim dt As New DataTable

        Try
            If _dateAtuAlt < DateTime.Now Then

                _strGeral = Nothing

                _bOnline = VerOn(_oComandoOnline, False)

                If _bOnline Then

                    ' "600" is the default interval in seconds. A numeric value below 20 is raised
                    ' to 20 and written back; for example, a configured "5" becomes "20", so the
                    ' next run comes 20 seconds later.
                    sHora = "600"
                    Configuracao(Me, "Timer", "Alteracao", sHora, ConfiguracaoEnum.ConfiguracaoInt, String.Empty, sCodLoja, Auxiliar.TipoConexao.Online, "RW")
                    If objAUX.TestNumero(sHora) Then
                        If Convert.ToInt32(sHora) < 20 Then
                            sHora = "20"
                            Configuracao(Me, "Timer", "Alteracao", sHora, ConfiguracaoEnum.ConfiguracaoInt, String.Empty, sCodLoja, Auxiliar.TipoConexao.Online, "W")
                        End If
                    End If

                    GenericCommand.GenericConnection = _oComandoOnline.Connection

                    If GenericCommand.GenericConnection.state = ConnectionState.Open Then

                        Try

                            _oComandoOnline.CommandText = " SELECT GETDATE() DATA"

                            ' The server's GETDATE is preferred; Util.PegaData is used if the
                            ' query fails or returns no rows.
                            If _oAdo.GenericReadSql(dt, _oComandoOnline, "DATA", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                                sData = _oData.DToST(dt.Rows(0).Item("DATA"), False)
                            Else
                                sData = _oData.DToST(Util.PegaData(), False)
                            End If


                            ' If the stored billing date is before the server date and INF_VERSAO
                            ' is not null, Timer1 is stopped and the method returns. _dateAtuAlt
                            ' is left unchanged, so the check repeats on the next call.
                            If drEmpresa.Item("DTA_FATURAMENTO") < _oData.SToD(sData) Then
                                If Not drEmpresa.Item("INF_VERSAO") Is DBNull.Value Then
                                    Mensagem("Data De Faturamento Menor Que Data Atual Do Servidor." & vbCrLf, True, False)
                                    Timer1.Enabled = False
                                    Exit Sub
                                End If
                            End If

                            ' An invalid date, or the all-minimum date string, ends the run before
                            ' AtuCaixa and before _dateAtuAlt is moved forward.
                            If objAUX.TestData(_oData.SToDT(sData)) Then
                                If sData = "00010101 00:00:00" Then
                                    Exit Sub
                                End If
                            Else

                                Exit Sub
                            End If

                        Catch ex As Exception
                            Mensagem("PegaData" & vbCrLf & ex.Message, True, False)
                            Exit Sub
                        End Try

                        Call AtuCaixa(sData)

                        Configuracao(Me, "Timer", "Data", sData, ConfiguracaoEnum.ConfiguracaoInt, String.Empty, sCodLoja, Auxiliar.TipoConexao.Online, "W")
                        ' Val returns 0 for non-numeric text, which would make the next run due at
                        ' once.
                        _dateAtuAlt = DateTime.Now.AddSeconds(Val(sHora))
                    End If
                End If

                ' Logged on every due run, including offline runs where sData is still empty.
                Mensagem(" AtuCaixa = " & _oData.DToCT(_dateAtuAlt) & " Finalizado Geral " & _oData.SToCT(sData), False, False)

            End If

        Catch ex As ThreadAbortException

        Catch ex As Exception
            Mensagem("Geral" & vbCrLf & ex.Message, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a timestamped entry to LogEcommerce\&lt;sDtaFatat&gt;.log under the current
    ''' directory, so each sDtaFatat value gets its own file. Errors are rethrown with the method
    ''' name, and the writer is closed in Finally either way.
    ''' </summary>
    Private Sub GravaLogXml(sXml As String, sDtaFatat As String)

        Dim sFile As New String(String.Empty)
        Dim sw As StreamWriter = Nothing

        Try

            sFile = CurDir()

            objAUX.AjeitaPath(sFile, "\")

            If Not Directory.Exists(sFile & "LogEcommerce") Then
                Directory.CreateDirectory(sFile & "LogEcommerce")
            End If

            sFile = sFile & "LogEcommerce\" & sDtaFatat & ".log"

            ' FileMode.Append creates the file if it is missing and writes at its end, so earlier
            ' entries are kept.
            sw = New StreamWriter(New FileStream(sFile, FileMode.Append), System.Text.Encoding.Default)

            sXml = _oData.DToHS(DateTime.Now) & vbCrLf & sXml & vbCrLf
            sw.WriteLine(sXml)

        Catch ex As ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro GravaLogXml" & vbCrLf & ex.Message)
        Finally
            If sw IsNot Nothing Then
                sw.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Stops Timer1, pauses the other workers and aborts both threads, with 100 ms waits. The inner
    ''' Try blocks swallow errors so the confirmation still appears. After the user confirms and
    ''' VerificaMaster passes, it runs UpdateInicializar for the store and records an occurrence.
    ''' </summary>
    Private Sub Inicializar()
        Dim frmD As New FormDados

        Try
            Try
                If Timer1.Enabled Then
                    Timer1.Enabled = False
                End If

                Call PauseResumeStopOutrasTH("P")

                If _thGeral.IsAlive Then
                    _thGeral.Abort()
                End If

                Threading.Thread.Sleep(100)
            Catch ex As Exception

            End Try

            Try
                If _thVerifica.IsAlive Then
                    _thVerifica.Abort()
                End If

                Threading.Thread.Sleep(100)
            Catch ex As Exception

            End Try

            If MessageBox.Show(Me, "Confirma Inicialização de Informações?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                If VerificaMaster(True) Then
                    ' The update reuses GenericCommand.GenericConnection, which Geral sets from
                    ' _oComandoOnline.Connection.
                    _oComandoOnline.Connection = GenericCommand.GenericConnection
                    _oComandoOnline.CommandText = CommandSql.UpdateInicializar(sCodLoja)

                    If _oAdo.GenericExecSqlNonQuery(_oComandoOnline, True, False, True, True) Then
                        Util.Registra_Ocor("Usuario Inicializou Informação", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "S", sCodLoja, "ADMIN", _oComandoOnline.Connection)
                    Else
                        MessageBox.Show(Me, "Não Foi Possível Inicializar Informações!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(Me, "Usuário Sem Permissão!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As ThreadAbortException
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Inicializar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally always builds fresh Geral and Verificar threads and turns the timer on, even
            ' when the user answered No or an error occurred; aborted threads cannot be restarted,
            ' so new ones are needed.
            _thGeral = New Thread(AddressOf Geral)
            _thGeral.IsBackground = True
            _thGeral.Start()

            _thVerifica = New Thread(AddressOf Verificar)
            _thVerifica.IsBackground = True
            _thVerifica.Start()

            If Not Timer1.Enabled Then
                Timer1.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds each worker only when its thread is missing or in the Stopped, Suspended or Aborted
    ''' state. It then calls PauseResumeStopOutrasTH with an empty code and starts any thread not
    ''' yet alive, passing "D". The result is True when at least one worker has both its object and
    ''' its thread; for example, an inactive eCommerce with active integrations still gives True.
    ''' </summary>
    Private Function IniciarOutrasTH()
        IniciarOutrasTH = False
        Try
            ' The ThreadState flags are tested with a bitwise And, so any one of the three states
            ' triggers a rebuild.
            If (_theCommerce Is Nothing) OrElse ((_theCommerce.ThreadState And (Threading.ThreadState.Stopped Or Threading.ThreadState.Suspended Or Threading.ThreadState.Aborted)) <> 0) Then
                _theCommerce = Nothing
                _oeCommerce = Nothing
                If eCommerce_Ativo() Then
                    _theCommerce = New Thread(AddressOf _oeCommerce.Executar)
                    _theCommerce.Name = "Welsarel eCommerce"
                    _theCommerce.IsBackground = True
                    _theCommerce.Priority = ThreadPriority.Normal
                End If
            End If

            If (_thIntegracoes Is Nothing) OrElse ((_thIntegracoes.ThreadState And (Threading.ThreadState.Stopped Or Threading.ThreadState.Suspended Or Threading.ThreadState.Aborted)) <> 0) Then
                ' _oIntegracoes must be cleared first, because Integracoes_Ativas builds a new
                ' ClassIntegracoes only when the field is Nothing.
                _thIntegracoes = Nothing
                _oIntegracoes = Nothing
                If Integracoes_Ativas() Then
                    _thIntegracoes = New Thread(AddressOf _oIntegracoes.Executar)
                    _thIntegracoes.Name = "Welsarel Integracoes"
                    _thIntegracoes.IsBackground = True
                    _thIntegracoes.Priority = ThreadPriority.Normal
                End If
            End If


            Call PauseResumeStopOutrasTH("")

            If _theCommerce IsNot Nothing AndAlso Not _theCommerce.IsAlive Then
                _theCommerce.Start("D")
            End If

            If _thIntegracoes IsNot Nothing AndAlso Not _thIntegracoes.IsAlive Then
                _thIntegracoes.Start("D")
            End If

        Catch ex As Exception
            Mensagem(ex.Message & " --> IniciarOutrasTH", True, False)
        Finally
            ' Set in Finally so the caller still gets a result after an exception.
            IniciarOutrasTH = (_oeCommerce IsNot Nothing AndAlso _theCommerce IsNot Nothing) OrElse (_oIntegracoes IsNot Nothing AndAlso _thIntegracoes IsNot Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when it builds a new ClassIntegracoes whose Ativo is true, and then hooks
    ''' onInfoLabel to the display handler. An existing object gives False. An inactive object stays
    ''' assigned, but since it has no thread it does not count in IniciarOutrasTH's result.
    ''' </summary>
    Private Function Integracoes_Ativas() As Boolean
        Try
            Integracoes_Ativas = False
            If _oIntegracoes Is Nothing Then
                _oIntegracoes = New ClassIntegracoes(Me, Auxiliar.TipoConexao.Local)
                If _oIntegracoes.Ativo() Then
                    AddHandler _oIntegracoes.onInfoLabel, AddressOf onEventDisplayIntegracoes
                    Integracoes_Ativas = True
                End If
            End If

        Catch ex As Exception
            Integracoes_Ativas = False
            Mensagem(ex.Message & " - Integracoes_Ativas", True, False)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same stop sequence as Inicializar, then shows FormDados modally once
    ''' VerificaUsuario passes with the confirmation text. Finally disposes the form, starts new
    ''' Geral and Verificar threads and turns the timer on.
    ''' </summary>
    Private Sub LimpaDados()

        Dim frmD As New FormDados
        Dim bTesteLib As Boolean = False

        Try
            Try
                If Timer1.Enabled Then
                    Timer1.Enabled = False
                End If

                Call PauseResumeStopOutrasTH("P")

                If _thGeral.IsAlive Then
                    _thGeral.Abort()
                End If

                Threading.Thread.Sleep(100)
            Catch ex As Exception

            End Try
            Try
                If _thVerifica.IsAlive Then
                    _thVerifica.Abort()
                End If

                Threading.Thread.Sleep(100)
            Catch ex As Exception

            End Try

            If VerificaUsuario(bTesteLib, "Confirma Atualização de Dados?") Then
                frmD.ShowDialog(Me)
            End If
        Catch ex As ThreadAbortException

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            frmD.Dispose()
            _thGeral = New Thread(AddressOf Geral)
            _thGeral.IsBackground = True
            _thGeral.Start()

            _thVerifica = New Thread(AddressOf Verificar)
            _thVerifica.IsBackground = True
            _thVerifica.Start()

            If Not Timer1.Enabled Then
                Timer1.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Calls from other threads re-enter through a blocking Invoke, so the balloon and text box are
    ''' touched only on the UI thread. With bMostra false, the text is only built up: bZera replaces
    ''' it and otherwise smsg is appended. For example, ("A",False,True), then ("B",False,False),
    ''' then ("",True,False) while hidden shows "AB".
    ''' </summary>
    Private Sub Notificação(smsg As String, bMostra As Boolean, bZera As Boolean)

        Dim _Not As _Notification = Nothing

        Try
            If Me.InvokeRequired Then
                _Not = New _Notification(AddressOf Notificação)

                Me.Invoke(_Not, New Object() {smsg, bMostra, bZera})
            Else
                If bMostra Then
                    ' A balloon is shown only while the form is hidden. An empty smsg reuses the
                    ' text built up so far, or returns when there is none.
                    If Not Me.Visible Then
                        If smsg <> String.Empty Then
                            IxrovelProNotifyIcon.BalloonTipText = smsg
                        ElseIf IxrovelProNotifyIcon.BalloonTipText = String.Empty Then
                            Exit Sub
                        End If
                        IxrovelProNotifyIcon.ShowBalloonTip(1000)

                        Threading.Thread.Sleep(10)


                        ' Moves the caret to the end of AvisoTextBox so the latest text is in
                        ' view.
                        AvisoTextBox.SelectionStart = AvisoTextBox.Text.Length
                        AvisoTextBox.ScrollToCaret()


                    End If

                Else
                    If bZera Then
                        IxrovelProNotifyIcon.BalloonTipText = smsg
                    Else
                        IxrovelProNotifyIcon.BalloonTipText &= smsg
                    End If

                End If
            End If
        Catch ex As ThreadAbortException

        Catch ex As Exception
            Mensagem("Notificacao" & vbCrLf & ex.Message, True, False)
        End Try

    End Sub
End Class
