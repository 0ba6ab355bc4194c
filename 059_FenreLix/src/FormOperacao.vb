' Presents the operations menu of the system. Each button handler checks the user's right to one
' numbered function through Conexao.Permissao.Autoriza_Modulo_Funcao, using ProPublicas.sUser,
' ProPublicas.sCodLoja and the connection in _oConexao, and then opens a dialog or runs a routine.
' Load opens that connection and records the machine name, so it has to run before any button is
' used. Daily closing and restore stop the external VALNEVIK and OBDALIN processes, and the
' closing also coordinates with other machines through INI files in the current directory. The
' NF-e button lets the user either build an invoice from a past sale, using the Vendas and
' Terminal query builders, or open the FormNotasAvulsas dialog.
Imports System.Windows.Forms
Imports Administracao
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.Util
Imports Identificacao

''' <summary>
''' The backup, closing, reports, restore and NF-e handlers share one pattern: check and clear their
''' button's Enabled flag, check the permission, act, and set Enabled back on each way out. Every
''' handler has a Catch that shows the exception text in a message titled with the handler's name.
''' </summary>
Public Class FormOperacao
    ''' <summary>
    ''' Handed to VerDadosInicial on Load. Every permission check in this form converts it with
    ''' CType to SqlClient.SqlConnection, and HistoricoVendas gives it to its command. Whatever is
    ''' stored here must therefore be a SqlConnection or Nothing. Any other object makes CType throw
    ''' InvalidCastException, which the handler's Catch turns into an error message.
    ''' </summary>
    Public _oConexao As Object = New Object
    ''' <summary>
    ''' Set to this computer's name on Load. It is the key removed under Maquinas in VALNEVIK.INI and
    ''' OBDALIN.INI.
    ''' </summary>
    Private _sMaquina As String = New String("")

    ''' <summary>
    ''' Builds the form from the designer and then adds a picture box with the system QR code for
    ''' the OPERACAO module, placed where QrCodePadrao says.
    ''' </summary>
    Sub New()

        ' Esta chamada é requerida pelo designer.
        InitializeComponent()

        ' Adicione quaisquer inicializações após a chamada InitializeComponent().

        'QrCode do Sistema
        Dim oQrCode As New clsBarrasQrCode.BarrasQrCode
        Dim oPosicaoImagem As clsBarrasQrCode.BarrasQrCode.PositionImage
        ' QrCodePadrao returns the bitmap together with the size and location to use, and the
        ' picture box below copies all of them.
        oPosicaoImagem = oQrCode.QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.OPERACAO)

        ' When QrCodePadrao gives no result or no bitmap, no picture box is added and the form
        ' opens without the code. No error is shown.
        If Not oPosicaoImagem Is Nothing AndAlso Not oPosicaoImagem.BitMap Is Nothing Then
            Dim oPicQrCode As New PictureBox
            oPicQrCode.BackColor = Color.White
            oPicQrCode.Height = oPosicaoImagem.Height
            oPicQrCode.Image = oPosicaoImagem.BitMap
            oPicQrCode.Location = oPosicaoImagem.Location
            oPicQrCode.Name = "QrCodeSistema"
            oPicQrCode.Width = oPosicaoImagem.Width
            ' CenterImage keeps the bitmap at its own size in the middle of the box instead of
            ' stretching it to the box.
            oPicQrCode.SizeMode = PictureBoxSizeMode.CenterImage
            ' Anchored to the left and bottom, so the code keeps its distance from the lower-left
            ' corner when the window is maximized in Load or resized later.
            oPicQrCode.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            Me.Controls.Add(oPicQrCode)
        End If

    End Sub

    ''' <summary>
    ''' Opens the administration dialog when the user holds function 324. There is no Enabled guard
    ''' here; the modal dialog itself blocks further clicks on this form until it closes.
    ''' </summary>
    Private Sub AdmButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdmButtonRedim.Click
        Try
            ' The last three arguments (False, "", False) are the same in every permission check
            ' of this form except the restore, which passes True as the fifth.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(324, ProPublicas.sUser, ProPublicas.sCodLoja, CType(_oConexao, SqlClient.SqlConnection), False, "", False) Then
                Dim FormAdm As FormAdm = New FormAdm
                FormAdm.ShowDialog(Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AdmButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a database backup for users holding function 321. A warning comes first when
    ''' VerificaSql reports that this is not the database server.
    ''' </summary>
    Private Sub BackupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupButtonRedim.Click
        Try
            ' The Enabled check and the disable that follows keep a click queued while the routine
            ' runs from starting a second backup. Every path out, including the Catch, sets
            ' Enabled back to True.
            If Not BackupButtonRedim.Enabled Then Exit Sub
            BackupButtonRedim.Enabled = False

            If Conexao.Permissao.Autoriza_Modulo_Funcao(321, ProPublicas.sUser, ProPublicas.sCodLoja, CType(_oConexao, SqlClient.SqlConnection), False, "", False) Then
                ' A False from VerificaSql does not block the backup. The user is warned and may
                ' continue, and answering No restores the button before leaving.
                If Not Auxiliar.VerificaSql() Then
                    If MessageBox.Show(Me, "Esta Função deve ser Executada Somente no Servidor do Banco De Dados !" & vbNewLine & "Continuar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        BackupButtonRedim.Enabled = True
                        Exit Sub
                    End If
                End If

                ' The button stays disabled until this call returns or throws, with this form
                ' passed as owner.
                ClassBackup.backup(Me, Nothing, True, True, True, False)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            BackupButtonRedim.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BackupButtonRedim.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. Load calls it when the connection fails and KeyDown calls it for F9, so
    ''' those paths end the same way as the button.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Daily closing. It stops VALNEVIK and OBDALIN and refuses to go on while another machine lists
    ''' either one. It then records the closing date, runs the closing dialog, and may restart both
    ''' programs from the same folder.
    ''' </summary>
    Private Sub FechamentoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FechamentoButtonRedim.Click
        ' The process lists are taken when the handler starts, before the Enabled guard and the
        ' permission check, so they hold what was running at the click. A VALNEVIK or OBDALIN
        ' started after that point is not in these arrays and is not killed below.
        Dim aValneVik() As Process = Process.GetProcessesByName("VALNEVIK")
        Dim aObdaLin() As Process = Process.GetProcessesByName("OBDALIN")
        Dim sDirValnevik As String = New String("")
        Dim sDta As String = New String("")
        Dim sPathRede As String = New String("")
        Dim sIxrovel As String = New String("")
        Dim sAtivaIxrovel As String = New String("")
        Dim oData As New Auxiliares.Data
        Dim oShow As New FrmShowAlert
        Dim oConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection()
        Dim oConnectionAux As SqlClient.SqlConnection = New SqlClient.SqlConnection()
        Dim oGenericCommand As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim dtMovimentacao As DataTable = New DataTable
        Dim dtItensMovimentacao As DataTable = New DataTable
        ' After the closing dialog, this flag decides whether both programs are started again.
        Dim bAtivaIxrovel As Boolean = False

        Try

            ' Re-entry guard, as in the backup handler. Each Exit Sub below first sets Enabled
            ' back to True, and the Catch does the same.
            If Not FechamentoButtonRedim.Enabled Then Exit Sub

            FechamentoButtonRedim.Enabled = False

            ' After the closing dialog, "P" in any case asks the user whether to start both
            ' programs, and "S" starts them without asking. Any other value skips the restart and
            ' logs the value.
            sAtivaIxrovel = "P"
            ' Read/write on ONLINE.INI in the current directory; the rule above applies to
            ' whatever this call leaves in sAtivaIxrovel.
            objINI.VarInis("VALNEVIK", "Habilita Apos Fechamento", sAtivaIxrovel, CurDir() & "\ONLINE.INI", "RW")

            ' Function 320 is checked only after ONLINE.INI has been read, so the INI call runs
            ' even for a user who is then refused.
            If Not Conexao.Permissao.Autoriza_Modulo_Funcao(320, ProPublicas.sUser, ProPublicas.sCodLoja, CType(_oConexao, SqlClient.SqlConnection), False, "", False) Then
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                FechamentoButtonRedim.Enabled = True
                Exit Sub
            End If

            ' Same server check as in the backup: the user may go on after the warning, and No
            ' ends the closing with the button enabled again.
            If Not Auxiliar.VerificaSql() Then
                If MessageBox.Show(Me, "Essa Função deve ser Executada Somente no " + vbNewLine + "Servidor do Banco de Dados !" & vbNewLine & "Continuar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    FechamentoButtonRedim.Enabled = True
                    Exit Sub
                End If
            End If

            ' A Path in debug.ini names the folder holding VALNEVIK.EXE and OBDALIN.EXE. When it is
            ' missing or blank, the current directory is used.
            If IO.File.Exists(CurDir() & "\debug.ini") Then
                ' Only the restart at the end of the method uses sDirValnevik. Killing processes
                ' and the Maquinas checks always work on INI files in the current directory.
                objINI.VarIni("Geral", "Path", sDirValnevik, CurDir() & "\debug.ini", "R")
            End If

            If sDirValnevik.Trim = String.Empty Then
                sDirValnevik = CurDir()
            End If

            '*****************************************************
            'VERIFICA SE VALNEVIK ESTÁ ABERTO /OU NA DIRETORIO DEFINIDO
            '*****************************************************
            oShow.lblMSG.Text = "Fechando ValneVik"
            ' The alert is shown and both it and its label are repainted at once. Otherwise the UI
            ' thread, busy with killing processes and reading INI files, would not paint the text.
            oShow.Show()
            oShow.lblMSG.Refresh()
            oShow.Refresh()

            ' Both branches remove this machine's entry and then ask VerificaUpDn whether any
            ' machine is still listed. This branch kills the local processes first. The other
            ' branch also warns and logs when no machine at all is running VALNEVIK.
            If aValneVik.Length > 0 Then
                ' The entry for this machine is removed before VerificaUpDn reads the section, so
                ' only other machines remain listed. For example, with CAIXA1 and this machine
                ' listed under Maquinas, the deletion leaves CAIXA1 alone. VerificaUpDn then
                ' returns True with "CAIXA1" in sIxrovel, and the closing is refused.
                objINI.DelChave("Maquinas", _sMaquina, CurDir() & "\VALNEVIK.INI")
                For Each pIxrovel As Process In aValneVik
                    ' Kill is not followed by WaitForExit, so a process may still be ending while
                    ' the next steps run.
                    pIxrovel.Kill()
                Next

                ' When another machine is listed the closing stops here, but the local VALNEVIK
                ' processes have already been killed and are not started again.
                If CBool(VerificaUpDn("U", sIxrovel)) Then
                    MessageBox.Show(Me, "Existe Valnevik Ativo Em Outra Maquina: " & vbNewLine & sIxrovel & vbNewLine &
                                    "Para Executar o Fechamento o VALNEVIK Deve Ser Fechado no Computador em que Estiver Ativo !",
                                     "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    FechamentoButtonRedim.Enabled = True
                    Exit Sub
                End If
            Else
                ' The entry is removed here too, even with no local process, so a leftover entry
                ' for this machine cannot make VerificaUpDn report it as another machine.
                objINI.DelChave("Maquinas", _sMaquina, CurDir() & "\VALNEVIK.INI")
                If CBool(VerificaUpDn("U", sIxrovel)) Then
                    MessageBox.Show(Me, "Existe Valnevik Ativo Em Outra Maquina: " & vbNewLine & sIxrovel & vbNewLine &
                                    "Para Executar o Fechamento o VALNEVIK Deve Ser Fechado no Computador em que Estiver Ativo !",
                                     "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    FechamentoButtonRedim.Enabled = True
                    Exit Sub
                Else
                    ' VALNEVIK was found neither here nor elsewhere. The closing goes on after the
                    ' warning, and the occurrence is logged against the current billing date.
                    MessageBox.Show(Me, "VALNEVIK Não Localizado Neste Computador, Para Executar o Fechamento o VALNEVIK Deve Ser Fechado no Computador em que Estiver Ativo !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' The log formats the billing date with oData.DToS, while the closing date
                    ' stored further on uses oData.DToST.
                    Registra_Ocor("VALNEVIK Não Estava Ativo Na Maquina Onde foi feito o Fechamento " & My.Computer.Name, oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), sCodLoja, "A", sCodLoja, ProPublicas.sUser, Nothing)
                End If
            End If

            ' Closes the "Fechando ValneVik" alert before the closing date is written.
            Auxiliar.FechaShow(oShow)
            '*******************************************************************************************************************************************************************

            sDta = oData.DToST(Publicas.drEmpresa("DTA_FATURAMENTO"), False)
            ' The billing date is stored as the closing date before OBDALIN is checked. It stays
            ' written even when that check stops the closing.
            ProPublicas.Configuracao(Me, "Fechamento", "Data", sDta, ConfiguracaoEnum.Data, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.MSSql, "W")
            Auxiliar.FechaShow(oShow)
            '*******************************************************************************************************************************************************************


            '*****************************************************
            'VERIFICA SE OBDALIN ESTÁ ABERTO NA DIRETORIO DEFINIDO
            '*****************************************************
            oShow = New FrmShowAlert
            ' A fresh alert is created because the previous one was closed, and a modeless form
            ' that has been closed is disposed and cannot be shown again.
            oShow.lblMSG.Text = "Fechando ObdaLin"
            oShow.Show()
            oShow.lblMSG.Refresh()
            oShow.Refresh()

            ' Same sequence for OBDALIN, against OBDALIN.INI.
            If aObdaLin.Length > 0 Then
                ' "D" makes VerificaUpDn read OBDALIN.INI, after this machine's key has been
                ' removed from it.
                objINI.DelChave("Maquinas", _sMaquina, CurDir() & "\OBDALIN.INI")
                For Each pIxrovel As Process In aObdaLin
                    pIxrovel.Kill()
                Next

                If CBool(VerificaUpDn("D", sIxrovel)) Then
                    MessageBox.Show(Me, "Existe OBDALIN Ativo Em Outra Maquina: " & vbNewLine & sIxrovel & vbNewLine & " Para Executar o Fechamento o OBDALIN Deve Ser Fechado no Computador em que Estiver Ativo !",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    ' Leaving here means the local VALNEVIK and OBDALIN processes have been killed
                    ' and the closing dialog never runs.
                    FechamentoButtonRedim.Enabled = True
                    Exit Sub
                End If
            Else
                objINI.DelChave("Maquinas", _sMaquina, CurDir() & "\OBDALIN.INI")
                If CBool(VerificaUpDn("D", sIxrovel)) Then
                    MessageBox.Show(Me, "Existe OBDALIN Ativo Em Outra Maquina: " & vbNewLine & sIxrovel & vbNewLine & "Para Executar o Fechamento o OBDALIN Deve Ser Fechado no Computador em que Estiver Ativo !",
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    FechamentoButtonRedim.Enabled = True
                    Exit Sub
                Else
                    MessageBox.Show(Me, "OBDALIN Não Localizado Neste Computador, Para Executar o Fechamento o OBDALIN Deve Ser Fechado no Computador em que Estiver Ativo !", "Atenção",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' This machine's name is appended to the log text, and the billing date is
                    ' formatted with DToS as in the VALNEVIK case.
                    Registra_Ocor("OBDALIN Não Estava Ativo Na Maquina Onde foi feito o Fechamento " & My.Computer.Name, oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), sCodLoja, "A", sCodLoja, ProPublicas.sUser, Nothing)
                End If

            End If

            ' Closes the "Fechando ObdaLin" alert before the closing dialog opens.
            Auxiliar.FechaShow(oShow)

            '*******************************************************************************************************************************************************************
            'INICIA FECHAMENTO
            '*******************************************************************************************************************************************************************
            Dim oFechar As New Almevik.FormFechamentoDiario With {.bAutomatico = False}
            ' The dialog is modal with bAutomatico False. Nothing it returns or sets is read here,
            ' so the restart step that follows comes up however the closing dialog ended.
            oFechar.ShowDialog(Me)

            ' When VerBancos returns True, no restart is offered and the log text names the
            ' same-database case. Only a False result leads to the restart block.
            If Not VerBancos() Then
                '*******************************************************************************************************************************************************************
                'ATIVA VALNEVIK && OBDALIN
                '*******************************************************************************************************************************************************************
                If sAtivaIxrovel.ToUpper = "P" Then
                    ' Yes is the default button, so pressing Enter restarts both programs.
                    bAtivaIxrovel = (MessageBox.Show(Me, "Ativa Valnevik e Obdalin ?", "Atenção",
                                                 MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes)
                ElseIf sAtivaIxrovel.ToUpper = "S" Then
                    bAtivaIxrovel = True
                Else
                    bAtivaIxrovel = False
                End If

                If bAtivaIxrovel Then
                    ' Closes the alert left over from the OBDALIN step before showing a new one
                    ' owned by this form.
                    Auxiliar.FechaShow(oShow)
                    oShow = New FrmShowAlert
                    oShow.lblMSG.Text = "Abrindo ValneVik"
                    ' Show(Me) makes this form the owner, so the alert stays above it during the
                    ' sleep that follows.
                    oShow.Show(Me)
                    oShow.lblMSG.Refresh()
                    oShow.Refresh()

                    ' VALNEVIK is started without checking whether one is already running, whereas
                    ' OBDALIN below is started only when none is.
                    If IO.File.Exists(sDirValnevik & "\VALNEVIK.EXE") Then
                        ' Started without waiting. The 10-second sleep then blocks this window
                        ' before OBDALIN is considered, and it is skipped when VALNEVIK.EXE is absent.
                        Shell(sDirValnevik & "\VALNEVIK.EXE", AppWinStyle.NormalNoFocus, False)
                        Threading.Thread.Sleep(10000)
                    End If

                    Auxiliar.FechaShow(oShow)

                    oShow = New FrmShowAlert
                    oShow.lblMSG.Text = "Abrindo ObdaLin"
                    oShow.Show(Me)
                    oShow.lblMSG.Refresh()
                    oShow.Refresh()

                    aObdaLin = Nothing
                    ' The list from the start of the method held processes that were killed, so it
                    ' is read again. OBDALIN is started only when none is running now.
                    aObdaLin = Process.GetProcessesByName("OBDALIN")

                    ' OBDALIN does not depend on VALNEVIK having started. It is launched whenever
                    ' no OBDALIN runs and OBDALIN.EXE exists in sDirValnevik.
                    If (aObdaLin Is Nothing OrElse aObdaLin.Length() = 0) AndAlso IO.File.Exists(sDirValnevik & "\OBDALIN.EXE") Then
                        Shell(sDirValnevik & "\OBDALIN.EXE", AppWinStyle.NormalNoFocus, False)
                    End If
                Else
                    ' sAtivaIxrovel is added to the text, so the log shows whether the user
                    ' answered No to the question ("P") or the INI value turned the restart off.
                    Registra_Ocor("Usuário " & Almevik.ProPublicas.sUser & " Não Ativou o VALNEVIK e OBDALIN (" & sAtivaIxrovel & ")",
                                        oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), sCodLoja, "A", sCodLoja, ProPublicas.sUser, Nothing)
                End If
            Else
                Registra_Ocor("Usuário " & Almevik.ProPublicas.sUser & " Não Ativou o VALNEVIK e OBDALIN (MESMO BANCO)",
                                        oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), sCodLoja, "A", sCodLoja, ProPublicas.sUser, Nothing)
            End If

            ' Normal end of the closing: the button is enabled again, and the Finally then closes
            ' whatever alert is current.
            FechamentoButtonRedim.Enabled = True

        Catch ex As Exception
            ' Errors from VerificaUpDn arrive here with its "VerificaUp" prefix in the message.
            MessageBox.Show(Me, ex.Message, "Erro FechamentoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            FechamentoButtonRedim.Enabled = True

        Finally
            ' The Finally also runs on every Exit Sub inside the Try, which is why the early exits
            ' do not close the alert themselves.
            Auxiliar.FechaShow(oShow)
        End Try

    End Sub

    ''' <summary>
    ''' Opens FormLiberar with no permission check and no Enabled guard.
    ''' </summary>
    Private Sub Liberar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LiberarButtonRedim.Click
        Dim FrmLiberar As FormLiberar = New FormLiberar

        Try
            FrmLiberar.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Liberar_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the reports dialog for users with function 621, under the same Enabled guard as the
    ''' backup.
    ''' </summary>
    Private Sub RelatoriosButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RelatoriosButtonRedim.Click
        Try

            If Not RelatoriosButtonRedim.Enabled Then Exit Sub
            RelatoriosButtonRedim.Enabled = False

            If Conexao.Permissao.Autoriza_Modulo_Funcao(621, ProPublicas.sUser, ProPublicas.sCodLoja, CType(_oConexao, SqlClient.SqlConnection), False, "", False) Then
                Dim FormRelatorio As FormRelatorio = New FormRelatorio

                FormRelatorio.ShowDialog(Me)
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here once the dialog returns.
                FormRelatorio.Dispose()
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            RelatoriosButtonRedim.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RelatoriosButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RelatoriosButtonRedim.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Restores the database for users with function 325. It kills the local VALNEVIK and OBDALIN,
    ''' opens its own connection, reads the company row and refuses when there is no previous
    ''' billing date. When movements exist for the current billing date, two confirmations and a
    ''' master login in FormLogSql are required. Only then come the final warnings and
    ''' ClassBackup.Restauracao.
    ''' </summary>
    Private Sub RestauracaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestauracaoButtonRedim.Click

        Dim dtEmpresa As DataTable = New DataTable
        Dim dtMovimentacao As DataTable = New DataTable
        Dim oGeneric As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oSql As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
        Dim oData As Auxiliares.Data = New Auxiliares.Data
        Dim oServer As Server
        ' As in the closing, the process lists are captured at entry, before the guard and the
        ' permission check.
        Dim aValneVik() As Process = Process.GetProcessesByName("VALNEVIK")
        Dim aObdaLin() As Process = Process.GetProcessesByName("OBDALIN")
        Dim sDir As String = String.Empty
        Dim oShow As FrmShowAlert = New FrmShowAlert
        ' FormLogSql is created up front but shown only when movements exist and the user accepts
        ' both warnings.
        Dim oAut As New FormLogSql

        Try

            ' Re-entry guard. Each Return or Exit Sub below sets Enabled back first, and the Catch
            ' does the same.
            If Not RestauracaoButtonRedim.Enabled Then Exit Sub
            RestauracaoButtonRedim.Enabled = False

            ' This is the only permission check in the form that passes True as the fifth
            ' argument.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(325, ProPublicas.sUser, ProPublicas.sCodLoja, CType(_oConexao, SqlClient.SqlConnection), True, "", False) Then
                If Not Auxiliar.VerificaSql() Then
                    If MessageBox.Show(Me, "Esta Função deve ser Executada Somente no Servidor do Banco De Dados !" & vbNewLine + "Continuar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        RestauracaoButtonRedim.Enabled = True
                        Exit Sub
                    End If
                End If

                If IO.File.Exists(CurDir() & "\debug.ini") Then
                    objINI.VarIni("Geral", "Path", sDir, CurDir() & "\debug.ini", "R")
                Else
                    sDir = CurDir()
                End If

                '*****************************************************
                'VERIFICA SE VALNEVIK ESTÁ ABERTO /OU NA DIRETORIO DEFINIDO
                '*****************************************************
                oShow.lblMSG.Text = "Fechando ValneVik"
                oShow.Show()
                oShow.lblMSG.Refresh()
                oShow.Refresh()

                ' Unlike the closing, the restore neither removes Maquinas entries nor checks
                ' other machines. It only kills the processes on this computer, and it never
                ' starts them again.
                If aValneVik.Length > 0 Then
                    For Each pIxrovel As Process In aValneVik
                        pIxrovel.Kill()
                    Next
                End If
                ' Close is called directly here, where the closing uses Auxiliar.FechaShow.
                oShow.Close()

                ' A new alert is needed because the closed one has been disposed.
                oShow = New FrmShowAlert
                oShow.lblMSG.Text = "Fechando ObdaLin"
                oShow.Show()
                oShow.lblMSG.Refresh()
                oShow.Refresh()

                If aObdaLin.Length > 0 Then
                    For Each pIxrovel As Process In aObdaLin
                        pIxrovel.Kill()
                    Next
                End If
                oShow.Close()

                ' The connection is opened into oGeneric.Connection, separate from _oConexao, and
                ' both queries below run on it. If it fails the user is warned and the method
                ' leaves, with VALNEVIK and OBDALIN already killed.
                If Not VerDadosInicial(Me, oServer, oGeneric.Connection, False, False, sCodLoja, False, False, False, Auxiliar.TipoConexao.MSSql, False) Then
                    MessageBox.Show(Me, "Não foi Possível Conectar ao Banco", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    RestauracaoButtonRedim.Enabled = True
                    Exit Sub
                End If

                ' Loads the company row for ProPublicas.sCodLoja. An empty result or a failed read
                ' leads to the "Dados Não Localizados" message.
                oGeneric.CommandText = ClassComando.SelectLoja(ProPublicas.sCodLoja, True)

                If oSql.GenericReadSql(dtEmpresa, oGeneric, "TB_EMPRESAS", Nothing, True) AndAlso dtEmpresa.Rows.Count > 0 Then

                    ' A NULL column becomes an empty string through ToString, so a company with no
                    ' previous billing date cannot be restored.
                    If dtEmpresa.Rows(0).Item("DTA_FATURAMENTO_ANTERIOR").ToString() <> String.Empty Then

                        ' Looks for movements on the current billing date as just read in
                        ' dtEmpresa, not on the one cached in Publicas.drEmpresa.
                        oGeneric.CommandText = ClassComando.SelectMovimentacao(oData.DToS(dtEmpresa.Rows(0).Item("DTA_FATURAMENTO")), ProPublicas.sCodLoja)

                        ' Without movements the code goes straight to the two final warnings. With
                        ' movements the user must answer Yes twice and then log in through
                        ' FormLogSql as a master user. Any No, or a non-master login, re-enables
                        ' the button and leaves.
                        If oSql.GenericReadSql(dtMovimentacao, oGeneric, "TB_ITENS_MOVIMENTACAO", Nothing, True) AndAlso dtMovimentacao.Rows.Count > 0 Then
                            If MessageBox.Show(Me, "Há Movimentação Atual." & vbNewLine & "Restauração não Permitida ! " & vbNewLine & "Autorizar ?", "Atenção",
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then

                                If MessageBox.Show(Me, "A Movimentação Atual Será Perdida. Continuar ?", "Atenção",
                                                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                                    ' FormLogSql checks the login on the same connection as the
                                    ' queries above.
                                    oAut._oConexao = oGeneric.Connection
                                    oAut.ShowDialog(Me)

                                    ' The log entry is written under the authorizing user's
                                    ' COD_USUARIO_SISTEMA, not ProPublicas.sUser, and is dated
                                    ' with the billing date from Publicas.drEmpresa.
                                    If oAut._bMaster Then
                                        Registra_Ocor("Usuário Autorizou Restauração com Movimentação!",
                                                       oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), sCodLoja, "3",
                                                       sCodLoja, oAut._drUsuario("COD_USUARIO_SISTEMA").ToString(), Nothing)
                                    Else
                                        MessageBox.Show(Me, "Usuário não tem Permissão para esta Operação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        RestauracaoButtonRedim.Enabled = True
                                        Return
                                    End If

                                Else
                                    RestauracaoButtonRedim.Enabled = True
                                    Exit Sub
                                End If
                            Else
                                RestauracaoButtonRedim.Enabled = True
                                Exit Sub
                            End If
                        End If

                        ' This warning is shown every time, with or without movements, before the
                        ' final Yes/No question.
                        MessageBox.Show(Me, "Esta Função SOBREPÕE a Data do Sistema." & vbNewLine +
                                        "Certifique-se da Necessidade de Executá-la !", "CUIDADO !",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        If MessageBox.Show(Me, "Confirma RESTAURAÇÃO ?" + vbNewLine + "O uso Indevido desta Função Causa Dados Irreversíveis.",
                                           "CUIDADO !", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                            ' Runs only on Yes. A No falls through to the re-enable after the If
                            ' blocks, with no further message.
                            ClassBackup.Restauracao(Me)
                        End If
                    Else
                        MessageBox.Show(Me, "Não há Informação De Data Anterior !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(Me, "Dados Não Localizados da Empresa :  " & sCodLoja & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, "Usuário não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            RestauracaoButtonRedim.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro RestauracaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            RestauracaoButtonRedim.Enabled = True

        Finally
            ' Closes the second alert again and releases the tables and the command used for both
            ' queries. Every path, including the early Return and Exit Sub, passes through this
            ' cleanup.
            oShow.Close()

            If Not dtMovimentacao Is Nothing Then
                dtMovimentacao.Dispose()
            End If

            If Not dtEmpresa Is Nothing Then
                dtEmpresa.Dispose()
            End If

            If Not oGeneric Is Nothing Then
                oGeneric.Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Opens the fiscal terminals form for users with function 323, once the company row is loaded.
    ''' </summary>
    Private Sub TerminaisButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TerminaisButtonRedim.Click
        ' Created before the Try so the Finally can always dispose it, including when the
        ' permission is refused and the form is never shown.
        Dim FormImp001 As TerminalFiscal.FormImp001 = New TerminalFiscal.FormImp001

        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(323, ProPublicas.sUser, ProPublicas.sCodLoja, CType(_oConexao, SqlClient.SqlConnection), False, "", False) Then
                ' Publicas.drEmpresa must already hold the company row; without it the form is not
                ' opened.
                If Not Publicas.drEmpresa Is Nothing Then
                    ' Shown without an owner, unlike the other dialogs of this form.
                    FormImp001.ShowDialog()
                Else
                    MessageBox.Show("Dados Não Localizados da Empresa :  " & ProPublicas.sCodLoja & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminaisButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally

            If Not FormImp001 Is Nothing Then
                FormImp001.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the database connection into _oConexao and prepares the screen. When VerDadosInicial
    ''' fails, the form is closed through F9Button_Click, but the rest of Load still runs because no
    ''' Exit Sub follows that call.
    ''' </summary>
    Private Sub FormOperacao_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oServer As Server = New Server

        Try
            If Not VerDadosInicial(Me, oServer, _oConexao, False, False, sCodLoja, False, True, False, Auxiliar.TipoConexao.MSSql, False) Then
                MessageBox.Show(Me, "Não Foi Possivel Conectar ao Banco!", "Erro FormOperacao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
                F9Button_Click(sender, New System.EventArgs)
            Else
            End If

            ' IniciarTelaPadrao gets the same ClassSevAux._lstButtons list that the Resize handler
            ' passes to FormResize.
            ClassSevAux.IniciarTelaPadrao(Me, ClassSevAux._lstButtons)
            ' Maximizing comes after IniciarTelaPadrao, so any Resize this raises finds that setup
            ' already done.
            Me.WindowState = FormWindowState.Maximized
            Me.StartPosition = FormStartPosition.CenterScreen

            _sMaquina = My.Computer.Name
            VersaoLabel.Text = String.Empty
            VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormOperacao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormOperacao_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Each resize passes ClassSevAux._lstButtons and the left edge of Label5Redim to
            ' FormResize. The two values of 10 are passed through unchanged.
            ClassSevAux.FormResize(ClassSevAux._lstButtons, Label5Redim.Left, 10, 10)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormOperacao_Resize", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the Maquinas section of VALNEVIK.INI ("U") or OBDALIN.INI ("D") lists any
    ''' machine, and puts the listed names in sIxrovel, one per line. Any other sTipo reads nothing and
    ''' returns False. The result is a boxed Boolean, which callers pass through CBool.
    ''' </summary>
    Private Function VerificaUpDn(ByVal sTipo As String, ByRef sIxrovel As String)
        ' Declared as Object, so the function, which has no As clause, hands back a boxed Boolean.
        Dim bAchou As Object
        Dim aIxrovel As New ArrayList
        Dim iAux As Integer = 0

        Try
            ' Both outputs are cleared first, so sIxrovel holds only this call's names even when
            ' the section is empty.
            bAchou = False
            sIxrovel = String.Empty

            ' bAchou was just set to False, so this block always runs.
            If Not bAchou Then
                ' ToUpper lets "d" and "u" work as "D" and "U".
                Select Case sTipo.ToUpper
                    Case "D"
                        '*****************************************************
                        'VERIFICA SE OBDALIN ESTÁ ABERTO NA DIRETORIA DO WAREHO
                        '*****************************************************
                        objINI.oldLerSecao("Maquinas", aIxrovel, CurDir() & "\OBDALIN.INI", True)
                    Case "U"
                        '*****************************************************
                        'VERIFICA SE VALNEVIK ESTÁ ABERTO NA DIRETORIA DO WAREHO
                        '*****************************************************
                        objINI.oldLerSecao("Maquinas", aIxrovel, CurDir() & "\VALNEVIK.INI", True)
                End Select

                ' An empty section, or an sTipo other than "D" or "U", leaves the list empty and
                ' the result False.
                bAchou = (aIxrovel.Count > 0)

                If bAchou Then
                    For y As Integer = 0 To aIxrovel.Count - 1
                        ' Each entry has the form key=value, and only the text before the first
                        ' "=" is kept. For "CAIXA2=1", IndexOf gives 6 and Substring(0, 6) gives
                        ' "CAIXA2". For an entry with no "=", IndexOf returns -1, Substring
                        ' throws, and the Catch throws the wrapped exception.
                        iAux = aIxrovel.Item(y).ToString.IndexOf("=")
                        sIxrovel += aIxrovel.Item(y).ToString.Substring(0, iAux) & vbNewLine
                    Next
                End If
            End If

        Catch ex As Exception
            bAchou = False
            ' The new exception carries "VerificaUp" and the original message. The closing
            ' handler's Catch shows it and enables the button again.
            Throw New Exception("VerificaUp" & vbNewLine & ex.Message)
        End Try

        Return bAchou

    End Function

    ''' <summary>
    ''' Only F9 is handled; it closes the form through F9Button_Click.
    ''' </summary>
    Private Sub FormOperacao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormOperacao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an NF-e from an earlier sale. The user picks a date range in FormDat002 and a sale in
    ''' a browse; the customer comes from the sale or, when it has none, from FormCli005. Emitter
    ''' data comes from Publicas.drEmpresa, and each sale item gets its tax data from a second
    ''' query. The result goes to ClassNota.Nota.GravaNotaFiscal. Any missing piece shows a message
    ''' and leaves, and the Finally closes the progress alert.
    ''' </summary>
    Private Sub HistoricoVendas()
        Dim FormDat002 As Almevik.FormDat002 = New Almevik.FormDat002
        Dim oGenericCommand As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oGeneric As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql
        Dim dtVenda As DataTable = New DataTable
        Dim dtProduto As DataTable = New DataTable
        Dim dtProdutoDados As DataTable = New DataTable
        Dim oBroVenda As Almevik.FormbrowsePrd = New Almevik.FormbrowsePrd
        Dim drVenda, drPrd As DataRow
        Dim oNotaClienteConfirma As New ClassNota.Nota.NotaCliente
        Dim oNotaClienteEmitente As New ClassNota.Nota.NotaCliente
        Dim lstProdutoConfirma As New Generic.List(Of ClassNota.Nota.NotaProduto)
        Dim oNotaProduto As New ClassNota.Nota.NotaProduto
        Dim oDadosNota As New ClassNota.Nota.DadosNota
        Dim oTransportador As New ClassNota.Nota.Transportador
        Dim oInicial As New FormInicial
        Dim sNrOrConfirma As New String("")
        Dim oData As New Auxiliares.Data
        Dim oShow As New Auxiliares.FrmShowAlert
        Dim tTipoConexao As Auxiliar.TipoConexao
        Dim oCliente As New FormCli005
        Dim sChaveAcesso As String

        Try

            ' drPrd stays Nothing when the customer is chosen in FormCli005. The tax lookup below
            ' uses that to decide where UF and CNPJ/CPF come from.
            drPrd = Nothing
            drVenda = Nothing

            If Conexao.Permissao.Autoriza_Modulo_Funcao(405, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, CType(Me._oConexao, SqlClient.SqlConnection), False, "", False) Then
                '***************************************************************************************************************************************************
                'SELECIONA A VENDA
                '***************************************************************************************************************************************************
                FormDat002.ShowDialog(Me)

                ' When _bF9 is set, the user left the date dialog and nothing else happens.
                If Not FormDat002._bF9 Then

                    oGenericCommand.Connection = _oConexao
                    ' Vendas returns text with @CODLOJAVENDA, @DTAINICIO and @DTAFINAL
                    ' placeholders. The arguments given to it do not appear in that text, so the
                    ' values come only from the parameters added below.
                    oGenericCommand.CommandText = Vendas(Almevik.ProPublicas.sCodLoja, FormDat002.sDtInicio, FormDat002.sDtFinal)
                    oGenericCommand.Parameters.Clear()
                    oGenericCommand.Parameters.AddWithValue("@CODLOJAVENDA", Almevik.ProPublicas.sCodLoja)
                    ' The start date gets 00:00:00 and the end date 23:59:59, so every sale on the
                    ' final day is included and a one-day range covers that whole day.
                    oGenericCommand.Parameters.AddWithValue("@DTAINICIO", FormDat002.sDtInicio & " 00:00:00")
                    oGenericCommand.Parameters.AddWithValue("@DTAFINAL", FormDat002.sDtFinal & " 23:59:59")

                    oShow.lblMSG.Text = "Selecionando Vendas"
                    oShow.Show(Me)
                    oShow.lblMSG.Refresh()

                    If oGeneric.GenericReadSql(dtVenda, oGenericCommand, "Venda", Nothing, True) AndAlso dtVenda.Rows.Count > 0 Then
                        ' BrowseTable returns the row the user picked, or Nothing when none was
                        ' picked.
                        drVenda = oBroVenda.BrowseTable(dtVenda, "Vendas", "V1", False, False, False, True, True, False, False)

                        ' COD_CLIENTE comes back empty when the sale has no TB_DADOS_VENDAS row
                        ' with flag I, or no customer in it. This is because Vendas uses LEFT
                        ' OUTER JOINs and a NULL becomes an empty string through ToString.
                        If Not drVenda Is Nothing Then
                            '***************************************************************************************************************************************************
                            'SELECIONA CLIENTE(SE EXISTIR)
                            '***************************************************************************************************************************************************
                            If drVenda("COD_CLIENTE").ToString() = String.Empty Then
                                '***************************************************************************************************************************************************
                                'PERGUNTA SE CONTINUA SEM CLIENTE
                                '***************************************************************************************************************************************************
                                If MessageBox.Show(Me, "Venda Sem Cliente Identificado! Continue?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                                    ' A sale with no customer can still produce an invoice, but
                                    ' only after the user picks one in FormCli005. Declining
                                    ' either question ends the method.
                                    oCliente._sOnline = False
                                    oCliente.ShowDialog(Me)

                                    ' The chosen customer is read from publica.oCliDataRow. If
                                    ' _bSair is set or that row is Nothing, the method ends with a
                                    ' message.
                                    If Not oCliente._bSair AndAlso publica.oCliDataRow IsNot Nothing Then
                                        oNotaClienteConfirma.sCodCliente = publica.oCliDataRow("COD_CLIENTE").ToString
                                        oNotaClienteConfirma.sBairro = publica.oCliDataRow("BAIRRO").ToString
                                        oNotaClienteConfirma.sComplemento = publica.oCliDataRow("COMPLEMENTO").ToString
                                        oNotaClienteConfirma.sDscEndereco = publica.oCliDataRow("NOME_LOGRADOURO").ToString
                                        oNotaClienteConfirma.sDscEstadual = publica.oCliDataRow("INSC_ESTADUAL").ToString
                                        oNotaClienteConfirma.sDscRazao = publica.oCliDataRow("RAZAO_SOCIAL").ToString
                                        oNotaClienteConfirma.sMunicipio = publica.oCliDataRow("MUNICIPIO").ToString
                                        oNotaClienteConfirma.sNroCep = publica.oCliDataRow("NRO_CEP").ToString
                                        oNotaClienteConfirma.sNroCnpj = publica.oCliDataRow("CNPJ_CPF").ToString
                                        oNotaClienteConfirma.sNroDDD = publica.oCliDataRow("NRO_DDD").ToString
                                        oNotaClienteConfirma.sNroImovel = publica.oCliDataRow("NRO_IMOVEL").ToString
                                        oNotaClienteConfirma.sNroTel = publica.oCliDataRow("NRO_FONE").ToString
                                        oNotaClienteConfirma.sUF = publica.oCliDataRow("UF").ToString
                                        oNotaClienteConfirma.sFlagCliente = "C"
                                        ' COD_SUFRAMA is copied only when the row has that column,
                                        ' so rows without it still work.
                                        If publica.oCliDataRow.Table.Columns.Contains("COD_SUFRAMA") Then oNotaClienteConfirma.sCodSuframa = publica.oCliDataRow("COD_SUFRAMA").ToString
                                    Else
                                        MessageBox.Show(Me, "Cliente Não Identificado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Exit Sub
                                    End If
                                Else
                                    Exit Sub
                                End If
                            Else
                                oShow.lblMSG.Text = "Verificando Dados do Cliente!"
                                oShow.lblMSG.Refresh()
                                oShow.Refresh()

                                ' The customer query is TorneRia.ComandoTxt.Conferencia with a
                                ' WHERE on the customer code appended; the sale's customer code is
                                ' passed as a parameter.
                                oGenericCommand.CommandText = TorneRia.ComandoTxt.Conferencia
                                oGenericCommand.CommandText += " WHERE " & vbNewLine & " TB_CLIENTE.COD_CLIENTE = @CODCLIENTE " & vbNewLine
                                oGenericCommand.Parameters.Clear()
                                oGenericCommand.Parameters.AddWithValue("@CODCLIENTE", drVenda("COD_CLIENTE").ToString())

                                If oGeneric.GenericReadSql(dtProdutoDados, oGenericCommand, "Venda", Nothing, True) AndAlso dtProdutoDados.Rows.Count > 0 Then
                                    ' Keeping this row in drPrd tells the tax lookup below to take
                                    ' UF and CNPJ/CPF from it instead of from publica.oCliDataRow.
                                    drPrd = dtProdutoDados.Rows(0)
                                    '***************************************************************************************************************************************************
                                    'VERIFICA DADOS DO CLIENTE
                                    '***************************************************************************************************************************************************
                                    oNotaClienteConfirma.sCodCliente = drPrd("COD_CLIENTE").ToString
                                    oNotaClienteConfirma.sBairro = drPrd("BAIRRO").ToString
                                    oNotaClienteConfirma.sComplemento = drPrd("COMPLEMENTO").ToString
                                    oNotaClienteConfirma.sDscEndereco = drPrd("NOME_LOGRADOURO").ToString
                                    oNotaClienteConfirma.sDscEstadual = drPrd("INSC_ESTADUAL").ToString
                                    oNotaClienteConfirma.sDscRazao = drPrd("RAZAO_SOCIAL").ToString
                                    oNotaClienteConfirma.sMunicipio = drPrd("MUNICIPIO").ToString
                                    oNotaClienteConfirma.sNroCep = drPrd("NRO_CEP").ToString
                                    oNotaClienteConfirma.sNroCnpj = drPrd("CNPJ_CPF").ToString
                                    oNotaClienteConfirma.sNroDDD = drPrd("NRO_DDD").ToString
                                    oNotaClienteConfirma.sNroImovel = drPrd("NRO_IMOVEL").ToString
                                    oNotaClienteConfirma.sNroTel = drPrd("NRO_FONE").ToString
                                    oNotaClienteConfirma.sUF = drPrd("UF").ToString
                                    oNotaClienteConfirma.sFlagCliente = "C"
                                    If drPrd.Table.Columns.Contains("COD_SUFRAMA") Then oNotaClienteConfirma.sCodSuframa = drPrd("COD_SUFRAMA").ToString
                                Else
                                    MessageBox.Show(Me, "Não Foi Possível Encontrar Dados do Cliente no Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End If
                            End If
                            '***************************************************************************************************************************************************
                            'GERA NR.ORCAMENTO PARA CONFIRMAR
                            '***************************************************************************************************************************************************
                            ProPublicas.Configuracao(Me, "Nota", "CODIGO", sNrOrConfirma, ConfiguracaoEnum.Numero, String.Empty, sCodLoja, Auxiliar.TipoConexao.oldAccess, "RW")
                            '***************************************************************************************************************************************************
                            'GERA OBJETO EMITENTE
                            '***************************************************************************************************************************************************
                            If Not Publicas.drEmpresa Is Nothing Then
                                ' When Publicas.drEmpresa is Nothing, the emitter keeps its
                                ' defaults. DDD and building number are always left empty, and
                                ' every field except the e-mail is trimmed.
                                oNotaClienteEmitente.sCodCliente = Trim(Publicas.drEmpresa("COD_LOJA").ToString)
                                oNotaClienteEmitente.sBairro = Trim(Publicas.drEmpresa("DSC_BAIRRO").ToString)
                                oNotaClienteEmitente.sComplemento = Trim(Publicas.drEmpresa("DSC_COMPLEMENTO").ToString)
                                oNotaClienteEmitente.sDscEndereco = Trim(Publicas.drEmpresa("DSC_ENDERECO").ToString)
                                oNotaClienteEmitente.sDscEstadual = Trim(Publicas.drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString)
                                oNotaClienteEmitente.sDscRazao = Trim(Publicas.drEmpresa("DSC_RAZAO_SOCIAL").ToString)
                                oNotaClienteEmitente.sEmail = Publicas.drEmpresa("DSC_EMAIL").ToString
                                oNotaClienteEmitente.sMunicipio = Trim(Publicas.drEmpresa("DSC_MUNICIPIO").ToString)
                                oNotaClienteEmitente.sNroCep = Trim(Publicas.drEmpresa("NRO_CEP").ToString)
                                oNotaClienteEmitente.sNroCnpj = Trim(Publicas.drEmpresa("NRO_CNPJ").ToString)
                                oNotaClienteEmitente.sNroDDD = String.Empty
                                oNotaClienteEmitente.sNroImovel = String.Empty
                                oNotaClienteEmitente.sNroTel = Trim(Publicas.drEmpresa("NRO_TELEFONE").ToString)
                                oNotaClienteEmitente.sUF = Trim(Publicas.drEmpresa("UF").ToString)
                            End If
                            '***************************************************************************************************************************************************
                            'GERA OBJETO PRODUTO
                            '***************************************************************************************************************************************************
                            oShow.lblMSG.Text = "Verificando Dados do(s) Produto(s) !"
                            oShow.lblMSG.Refresh()
                            oShow.Refresh()
                            dtProdutoDados = New DataTable
                            ' The argument is True when the sale has a customer. The text returned
                            ' by Produtos_QuitaDO is completed here with the filter for one sale's
                            ' items (store, movement date, movement number) and its ORDER BY.
                            oGenericCommand.CommandText = TorneRia.ComandoTxt.Produtos_QuitaDO(Not (drVenda("COD_CLIENTE").ToString().Trim() = String.Empty))
                            oGenericCommand.CommandText += " (TB_ITENS_MOVIMENTACAO.COD_LOJA=@CODLOJAMOV AND  TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO=@DTAMOVIMENTACAO AND  TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO=@NROMOVIMENTACAO )) " & vbNewLine & _
                            " ORDER BY " & _
                            " DSC_PRODUTO, " & _
                            " COD_PRODUTO, " & _
                            " VLR_ITEM, " & _
                            " VLR_DESC_1, " & _
                            " VLR_DESC_2, " & _
                            " VLR_DESC_3 "

                            oGenericCommand.Parameters.Clear()
                            ' @CODCLIENTE gets the raw column value, which may be DBNull for a
                            ' sale without a customer.
                            oGenericCommand.Parameters.AddWithValue("@CODCLIENTE", drVenda("COD_CLIENTE"))
                            oGenericCommand.Parameters.AddWithValue("@CODLOJAMOV", drVenda("COD_LOJA").ToString())
                            ' The sale is matched to its items through COD_LOJA, the date of
                            ' DTA_HRA_VENDA as formatted by DToST, and NRO_VENDA taken as
                            ' NRO_MOVIMENTACAO.
                            oGenericCommand.Parameters.AddWithValue("@DTAMOVIMENTACAO", oData.DToST(drVenda("DTA_HRA_VENDA"), False))
                            oGenericCommand.Parameters.AddWithValue("@NROMOVIMENTACAO", drVenda("NRO_VENDA").ToString())

                            ' An empty result ends the method with the "Não Foi Possível de
                            ' Encontrar" warning, and nothing is written.
                            If oGeneric.GenericReadSql(dtProduto, oGenericCommand, "PRODUTO", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                                For i As Integer = 0 To dtProduto.Rows.Count - 1
                                    ' The alert shows each product's description while its tax
                                    ' data is looked up.
                                    oShow.lblMSG.Text = "Produto: " & dtProduto.Rows(i)("DSC_PRODUTO")
                                    oShow.Refresh()
                                    oShow.lblMSG.Refresh()
                                    oNotaProduto = Nothing
                                    oNotaProduto.dDesc1 = dtProduto.Rows(i)("VLR_DESC_1")
                                    oNotaProduto.dDesc2 = dtProduto.Rows(i)("VLR_DESC_2")
                                    oNotaProduto.dDesc3 = dtProduto.Rows(i)("VLR_DESC_3")
                                    oNotaProduto.dDescCx = dtProduto.Rows(i)("VLR_DESC_CAIXA")
                                    oNotaProduto.dQtde = dtProduto.Rows(i)("QTD_PEDIDO")
                                    oNotaProduto.sCodProduto = dtProduto.Rows(i)("COD_PRODUTO")
                                    ' VLR_ITEM fills both the purchase value and the sale value.
                                    oNotaProduto.dVlrCpa = dtProduto.Rows(i)("VLR_ITEM")
                                    oNotaProduto.dVlrVda = dtProduto.Rows(i)("VLR_ITEM")
                                    oNotaProduto.sDscProduto = dtProduto.Rows(i)("DSC_PRODUTO")
                                    oNotaProduto.sNroVenda = dtProduto.Rows(i)("NRO_MOVIMENTACAO")
                                    oNotaProduto.dCoo = dtProduto.Rows(i)("COO")
                                    oNotaProduto.sCdMaq = dtProduto.Rows(i)("IDE_MAQUINA").ToString()
                                    oNotaProduto.sOperacao = dtProduto.Rows(i)("FLG_OPERACAO")
                                    oNotaProduto.sControle = dtProduto.Rows(i)("FLG_CONTROLE").ToString
                                    oNotaProduto.dEmbalagem = dtProduto.Rows(i)("QTD_EMBALAGEM")
                                    oNotaProduto.dDespesas = dtProduto.Rows(i)("VLR_OUTROS")
                                    oNotaProduto.sCEST = dtProduto.Rows(i)("DSC_CEST")
                                    oNotaProduto.scProdANVISA = dtProduto.Rows(i)("COD_MS")

                                    ' This applies only when the company's UF is SP and the item
                                    ' has a KEY_ACESSO, in which case the key is collected as a
                                    ' referenced document. Each key is added once, and at most 999
                                    ' keys are kept.
                                    If Not Publicas.drEmpresa Is Nothing AndAlso Publicas.drEmpresa("UF").ToString.Trim = "SP" AndAlso dtProduto.Columns.Contains("KEY_ACESSO") AndAlso dtProduto.Rows(i)("KEY_ACESSO").ToString.Trim <> String.Empty Then

                                        sChaveAcesso = dtProduto.Rows(i)("KEY_ACESSO").ToString.Trim
                                        ' The key is upper-cased first, so "CFe", "cfe" and "CFE"
                                        ' are all removed, and the rest of the key stays in upper
                                        ' case.
                                        sChaveAcesso = sChaveAcesso.ToUpper().Replace("CFE", "")

                                        If oDadosNota.lstNrRef Is Nothing Then oDadosNota.lstNrRef = New Generic.List(Of String)

                                        ' FindIndex below zero means the key is not yet in the
                                        ' list, so several items from the same receipt add a
                                        ' single reference.
                                        If oDadosNota.lstNrRef.FindIndex(Function(ByVal sKeyAcesso As String) _
                                            sKeyAcesso = sChaveAcesso) < 0 AndAlso _
                                            oDadosNota.lstNrRef.Count < 999 Then
                                            oDadosNota.lstNrRef.Add(sChaveAcesso)
                                        End If
                                    End If

                                    dtProdutoDados = New DataTable
                                    ' Produto gets the customer's UF, or an empty string when sUF
                                    ' is Nothing.
                                    oGenericCommand.CommandText = TorneRia.ComandoTxt.Produto(True, If(oNotaClienteConfirma.sUF, ""))
                                    With oGenericCommand.Parameters
                                        .Clear()
                                        ' Publicas.drEmpresa is read here without the Nothing
                                        ' check used for the emitter.
                                        .AddWithValue("@CODLOJA", Publicas.drEmpresa("COD_LOJA"))
                                        .AddWithValue("@FLGTIPOOPERACAO", "A")
                                        .AddWithValue("@CODPRODUTO", Trim(dtProduto.Rows(i)("COD_PRODUTO").ToString()))
                                        If Not drPrd Is Nothing Then
                                            .AddWithValue("@UF", drPrd("UF").ToString.ToUpper())
                                            ' The length of the trimmed CNPJ_CPF decides
                                            ' @FLGCGCPF: up to 11 characters gives "N", more gives
                                            ' "S". An 11-digit CPF gives "N" and a 14-digit CNPJ
                                            ' gives "S". Punctuation counts toward the length.
                                            If drPrd("cnpj_cpf").ToString.Trim.Length <= 11 Then
                                                .AddWithValue("@FLGCGCPF", "N")
                                            Else
                                                .AddWithValue("@FLGCGCPF", "S")
                                            End If
                                            ' @FLGESTADO is "F" when the customer's UF differs
                                            ' from the company's and "D" when they match, compared
                                            ' in upper case.
                                            If drPrd("UF").ToString.ToUpper() <> Publicas.drEmpresa("UF").ToString.ToUpper Then
                                                .AddWithValue("@FLGESTADO", "F")
                                            Else
                                                .AddWithValue("@FLGESTADO", "D")
                                            End If
                                        Else
                                            ' The same three parameters are taken from
                                            ' publica.oCliDataRow when the customer was picked in
                                            ' FormCli005.
                                            .AddWithValue("@UF", publica.oCliDataRow("UF").ToString.ToUpper())
                                            If publica.oCliDataRow("cnpj_cpf").ToString.Trim.Length <= 11 Then
                                                .AddWithValue("@FLGCGCPF", "N")
                                            Else
                                                .AddWithValue("@FLGCGCPF", "S")
                                            End If
                                            If publica.oCliDataRow("UF").ToString.ToUpper() <> Publicas.drEmpresa("UF").ToString.ToUpper Then
                                                .AddWithValue("@FLGESTADO", "F")
                                            Else
                                                .AddWithValue("@FLGESTADO", "D")
                                            End If
                                        End If
                                    End With
                                    dtProdutoDados = New DataTable
                                    ' A product with no tax row ends the whole method with a
                                    ' message, so no partial invoice is written.
                                    If oGeneric.GenericReadSql(dtProdutoDados, oGenericCommand, "DADOS", Nothing, True) AndAlso dtProdutoDados.Rows.Count > 0 Then
                                        oNotaProduto.dVlrIpi = CType(dtProdutoDados.Rows(0)("VALOR_IPI"), Decimal)
                                        oNotaProduto.sCodClassificacao = Trim(dtProdutoDados.Rows(0)("COD_CLASSIFICACAO").ToString)
                                        oNotaProduto.sCodSituacao = Trim(dtProdutoDados.Rows(0)("COD_SITUACAO").ToString)
                                        oNotaProduto.sCodTipoProduto = Trim(dtProdutoDados.Rows(0)("COD_TIPO_PRODUTO").ToString)
                                        oNotaProduto.dTributacao = CType(dtProdutoDados.Rows(0)("PER_TRIBUTACAO"), Decimal)
                                        oNotaProduto.sTributado = Trim(dtProdutoDados.Rows(0)("COD_TRIBUTACAO").ToString)
                                        oNotaProduto.sCodBarra = Trim(dtProdutoDados.Rows(0)("COD_PRODUTO").ToString)
                                        ' A NULL origin code also ends the method, with a message
                                        ' naming the product so its fiscal operation can be
                                        ' corrected.
                                        If dtProdutoDados.Rows(0)("COD_ORIGEM") IsNot DBNull.Value Then
                                            oNotaProduto.sCdOrigem = Trim(dtProdutoDados.Rows(0)("COD_ORIGEM"))
                                        Else
                                            MessageBox.Show("Verifique no Cadastro de Operação Fiscal o Campo Código Origem !" & vbNewLine & "Produto: " & dtProduto.Rows(i)("DSC_PRODUTO"), "Atenção",
                                                             MessageBoxButtons.OK, MessageBoxIcon.Information)

                                            Exit Sub
                                        End If
                                        oNotaProduto.sCdPis = dtProdutoDados.Rows(0)("COD_PIS").ToString.Trim
                                        oNotaProduto.sCdCofins = dtProdutoDados.Rows(0)("COD_COFINS").ToString.Trim
                                        oNotaProduto.dPerPis = dtProdutoDados.Rows(0)("PER_PIS")
                                        oNotaProduto.dPerCofins = dtProdutoDados.Rows(0)("PER_COFINS")
                                        oNotaProduto.sDscClassificacao = Trim(dtProdutoDados.Rows(0)("DSC_CLASSIFICACAO").ToString)
                                        oNotaProduto.sCfop = Trim(dtProdutoDados.Rows(0)("COD_CFOP").ToString)
                                        oNotaProduto.sCdUnidade = Trim(dtProdutoDados.Rows(0)("COD_UNIDADE").ToString)
                                        ' The item value is the base for the difference between
                                        ' the destination and interstate rates.
                                        oNotaProduto.dProdUf = CType(dtProduto.Rows(i)("VLR_ITEM"), Decimal)
                                        oNotaProduto.dIcmsUf = CType(dtProdutoDados.Rows(0)("PER_DESTINO"), Decimal)
                                        oNotaProduto.dInterEst = CType(dtProdutoDados.Rows(0)("PER_INTER"), Decimal)
                                        ' Convert.ToInt32 rounds the share to a whole number, with
                                        ' halves going to the even value, so 40.5 becomes 40.
                                        oNotaProduto.dInterPart = Convert.ToInt32(dtProdutoDados.Rows(0)("PER_IDESTINO"))
                                        ' The difference is the absolute gap between the two rates
                                        ' applied to the item value. For an item of 200 with
                                        ' PER_DESTINO 18 and PER_INTER 12, this gives 36 − 24 =
                                        ' 12.
                                        Dim dPercDifal As Decimal = CType(Math.Abs((dtProdutoDados.Rows(0)("PER_DESTINO") * oNotaProduto.dProdUf / 100) - (dtProdutoDados.Rows(0)("PER_INTER") * oNotaProduto.dProdUf / 100)), Decimal)
                                        ' The difference is split by two whole-number shares:
                                        ' dValorIcmsUf uses PER_IORIGEM and dValorIcmsRem uses
                                        ' PER_IDESTINO. With a difference of 12, shares of 40 and
                                        ' 60 give 4.8 and 7.2.
                                        oNotaProduto.dValorIcmsUf = (dPercDifal * Convert.ToInt32(dtProdutoDados.Rows(0)("PER_IORIGEM"))) / 100
                                        oNotaProduto.dValorIcmsRem = (dPercDifal * Convert.ToInt32(dtProdutoDados.Rows(0)("PER_IDESTINO"))) / 100

                                        'se for consumidor final
                                        oNotaProduto.dFCPUF = 0
                                        ' Both FCP fields are set to zero for every item.
                                        oNotaProduto.dValorFCPUF = 0

                                        ' Kept as a decimal; a reduction of 33.33 stays
                                        ' 33.33.
                                        oNotaProduto.dPER_REDUCAO = CType(dtProdutoDados.Rows(0)("PER_REDUCAO"), Decimal)

                                    Else
                                        MessageBox.Show("Verifique o Cadastro de Operação Fiscal !" & vbNewLine & "Produto: " & dtProduto.Rows(i)("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                    ' Each item is added only after its tax data is complete.
                                    ' Leaving the loop early means no invoice is recorded.
                                    lstProdutoConfirma.Add(oNotaProduto)
                                Next

                                '****************************************************************************
                                'MONTA DADOS NOTA GERA ORÇAMENTO PARA CONFIRMAR A NOTA
                                '****************************************************************************
                                oDadosNota.sUsuario = Almevik.ProPublicas.sUser
                                ' Default values for the note. Series and model may be replaced
                                ' below, from TB_TERMINAL or from the CONVENIO configuration.
                                oDadosNota.sCodOperacao = "V"
                                oDadosNota.sIdePedido = String.Empty
                                oDadosNota.sNroSerie = "999"
                                oDadosNota.sNroModelo = "55"
                                oDadosNota.sNroNota = String.Empty
                                oDadosNota.sNrNfe = String.Empty
                                oDadosNota.sData = String.Empty
                                oDadosNota.sOperacao = "S"
                                oDadosNota.sChave = String.Empty
                                oDadosNota.sMsg = String.Empty

                                dtProdutoDados = New DataTable
                                ' Terminal returns the first invoice terminal of the store that
                                ' has both series and model filled.
                                oGenericCommand.CommandText = Terminal()
                                ' A terminal row sets series and model and selects MSSql.
                                ' Otherwise the CONVENIO SERIE and MODELO values are read with
                                ' "RW" through the oldAccess configuration, and that connection
                                ' type is used for recording.
                                If oGeneric.GenericReadSql(dtProdutoDados, oGenericCommand, "Terminal", Nothing, True) AndAlso dtProdutoDados.Rows.Count > 0 Then
                                    oDadosNota.sNroSerie = dtProdutoDados.Rows(0)("NRO_SERIE").ToString()
                                    oDadosNota.sNroModelo = dtProdutoDados.Rows(0)("NRO_MODELO").ToString()
                                    tTipoConexao = Auxiliar.TipoConexao.MSSql
                                Else
                                    tTipoConexao = Auxiliar.TipoConexao.oldAccess
                                    ProPublicas.Configuracao(Me, "CONVENIO", "SERIE", oDadosNota.sNroSerie, ConfiguracaoEnum.Texto, String.Empty, sCodLoja, Auxiliar.TipoConexao.oldAccess, "RW")
                                    ProPublicas.Configuracao(Me, "CONVENIO", "MODELO", oDadosNota.sNroModelo, ConfiguracaoEnum.Texto, String.Empty, sCodLoja, Auxiliar.TipoConexao.oldAccess, "RW")
                                End If

                                ' sNroNota was set to an empty string above, so the check comes
                                ' down to an empty series.
                                If oDadosNota.sNroNota = String.Empty AndAlso oDadosNota.sNroSerie = String.Empty Then
                                    MessageBox.Show(Me, "Não Existe Terminal de Nota Fiscal Configurado!", "Atenção", MessageBoxButtons.OK)
                                    Exit Sub
                                End If

                                ' The progress alert is closed before the invoice is recorded.
                                Auxiliar.FechaShow(oShow)
                                '****************************************************************************************************************************************************
                                'GRAVA NOTA FISCAL
                                '****************************************************************************************************************************************************
                                If ClassNota.Nota.GravaNotaFiscal(Me, oNotaClienteEmitente, oNotaClienteConfirma, lstProdutoConfirma, oDadosNota, oTransportador, tTipoConexao, Nothing, "N", "", Nothing, "7", False, "5929", 0D) Then

                                End If

                            Else
                                MessageBox.Show(Me, "Não Foi Possível de Encontrar o(s) Produto(s) da Venda Selecionada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If

                        ElseIf dtVenda.Rows.Count > 0 Then
                            ' This branch is reached when the browse returned no row. dtVenda
                            ' always has rows here, so the message means that no sale was picked.
                            MessageBox.Show(Me, "Selecione Uma Venda Para Impressão de Nota!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        MessageBox.Show(Me, "Não Existe Venda Para Essa Seleção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Any exception ends up here, and the Finally still closes the alert.
            MessageBox.Show(Me, ex.Message, "Atenção (HistoricoVendas)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(oShow)
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormNotasAvulsas for users holding function 622.
    ''' </summary>
    Private Sub NotasAvulsas()
        Dim oFormNotasAvulsas As ClassNota.FormNotasAvulsas = Nothing

        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(622, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, CType(Me._oConexao, SqlClient.SqlConnection), False, "", False) Then
                oFormNotasAvulsas = New ClassNota.FormNotasAvulsas
                oFormNotasAvulsas.ShowDialog(Me)
            Else
                MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Atenção (NotasAvulsas)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposal is wrapped in its own Try so that an error while disposing does not escape
            ' from the Finally.
            If Not oFormNotasAvulsas Is Nothing Then
                Try
                    oFormNotasAvulsas.Dispose()
                Catch ex2 As Exception

                End Try
                oFormNotasAvulsas = Nothing
            End If
        End Try
    End Sub

    Public Shared Function Vendas(ByVal sCodLoja As String, ByVal sDtaInicio As String, ByVal sDtaFinal As String) As String
        Dim sSql As String

        sSql = " SELECT " & vbNewLine & _
               " V.COD_LOJA, " & vbNewLine & _
               " V.NRO_VENDA, " & vbNewLine & _
               " V.DTA_HRA_VENDA, " & vbNewLine & _
               " CONVERT(VARCHAR,V.DTA_HRA_VENDA,103) AS DTA_VENDA, " & vbNewLine & _
               " V.STS_VENDA, " & vbNewLine & _
               " ISNULL(V.VLR_VENDA,0) AS VLR_VENDA, " & vbNewLine & _
               " DV.COD_CLIENTE, " & vbNewLine & _
               " DV.COD_CONSUMIDOR, " & vbNewLine & _
               " C.NOME_FANTASIA, " & vbNewLine & _
               " CS.NOME_CONSUMIDOR " & vbNewLine & _
               " FROM TB_VENDAS V " & vbNewLine & _
               " LEFT OUTER JOIN TB_DADOS_VENDAS DV ON " & vbNewLine & _
               " V.COD_LOJA = DV.COD_LOJA AND " & vbNewLine & _
               " V.NRO_VENDA = DV.NRO_VENDA AND " & vbNewLine & _
               " V.DTA_HRA_VENDA = DV.DTA_HRA_VENDA AND " & vbNewLine & _
               " V.STS_VENDA = DV.STS_VENDA AND " & vbNewLine & _
               " DV.FLG_DADOS_VENDAS = 'I' " & vbNewLine & _
               " LEFT OUTER JOIN TB_CLIENTE C ON " & vbNewLine & _
               " C.COD_CLIENTE = DV.COD_CLIENTE " & vbNewLine & _
               " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON " & vbNewLine & _
               " CS.COD_CLIENTE = C.COD_CLIENTE AND " & vbNewLine & _
               " CS.COD_CONSUMIDOR = DV.COD_CONSUMIDOR " & vbNewLine & _
               " WHERE " & vbNewLine & _
               " V.COD_LOJA = @CODLOJAVENDA AND " & vbNewLine & _
               " V.DTA_HRA_VENDA >= @DTAINICIO AND " & vbNewLine & _
               " V.DTA_HRA_VENDA <= @DTAFINAL " & vbNewLine & _
               " ORDER BY V.COD_LOJA, V.DTA_HRA_VENDA, V.NRO_VENDA " & vbNewLine

        Return sSql

    End Function

    ''' <summary>
    ''' Builds the query for the terminal of type N with the lowest COD_TERMINAL that has non-empty
    ''' series and model. The sCodLoja in scope is written straight into the text. The function has
    ''' no As clause, so it returns the string as Object.
    ''' </summary>
    Public Shared Function Terminal()
        Dim sSql As String

        sSql = " SELECT " & vbNewLine & _
                        " TOP 1 " & vbNewLine & _
                        " COD_TERMINAL, " & vbNewLine & _
                        " NRO_SERIE, " & vbNewLine & _
                        " NRO_MODELO " & vbNewLine & _
                        " FROM TB_TERMINAL " & vbNewLine & _
                        " WHERE " & vbNewLine & _
                        " FLG_TIPO_TERMINAL = 'N' AND " & vbNewLine & _
                        " ISNULL(NRO_MODELO,'') <> '' AND " & vbNewLine & _
                        " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine & _
                        " ISNULL(NRO_SERIE,'') <> '' " & vbNewLine & _
                        " ORDER BY COD_TERMINAL  " & vbNewLine

        Return sSql

    End Function

    ''' <summary>
    ''' Lets the user choose between building an invoice from a past sale (code 0) and the
    ''' FormNotasAvulsas dialog (code 1).
    ''' </summary>
    Private Sub NfeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NfeButtonRedim.Click

        Dim oItensSelecionar As New Dictionary(Of Integer, String) From {{0, "Histórico de Vendas"}, {1, "Notas Avulsas"}}

        Try
            If Not NfeButtonRedim.Enabled Then Exit Sub
            NfeButtonRedim.Enabled = False

            ' Deletes the key "Habilitar Emissao de NFe Avulsas" from online.ini in the current
            ' directory on every click, before the choice is shown.
            objINI.DelChave("NFe Geral", "Habilitar Emissao de NFe Avulsas", IO.Path.Combine(CurDir(), "online.ini"))

            Dim oFormSelecionar As New Auxiliares.FormSelecionar With {.ListaObject = oItensSelecionar, .Ordenar = Auxiliares.FormSelecionar.enumOrdenar.Codigo}
            oFormSelecionar.ShowDialog(Me)

            ' Any CodigoLista other than 0 or 1 runs neither routine, and the button is simply
            ' enabled again.
            Select Case oFormSelecionar.CodigoLista
                Case 0 : HistoricoVendas()
                Case 1 : NotasAvulsas()
            End Select

            NfeButtonRedim.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Atenção (NfeButton_Click)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' HistoricoVendas and NotasAvulsas catch their own errors, so this Catch only sees
            ' exceptions from the chooser and the INI call.
            If Not NfeButtonRedim.Enabled Then NfeButtonRedim.Enabled = True
        End Try

    End Sub
End Class
