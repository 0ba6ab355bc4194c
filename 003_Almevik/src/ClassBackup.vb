''' <summary>
''' Backs up and restores the SQL Server database configured as the local connection, driven from a
''' WinForms window and, when given, a FormFechamentoDiario progress list. backup connects through
''' ProPublicas.VerDadosInicial, may check a permission, stops unless IsLocalHost accepts the
''' server, builds a .bak path, runs BACKUP DATABASE and then writes log entries locally and, if
''' reachable, online. Restauracao opens a separate connection to master, kills the sessions using
''' the target database and runs RESTORE with REPLACE, then logs in the same two places. Both send
''' their SQL through THGenericExecSqlNonQuery, which runs it on a worker thread while the UI thread
''' keeps pumping messages. IsLocalHost, IsLocalIpAddress and IsInRange decide locality by name
''' resolution, ping and a same-/24 range test.
''' </summary>
Public Class ClassBackup

    ''' <summary>
    ''' Flags: bMsg shows the confirmation and the alert window, bEscolhe lets the user pick the
    ''' file, bVerAutori turns on the permission check, and bAutomatico sends problems to the error
    ''' log instead of message boxes. oForm may be Nothing, and every progress line is guarded for
    ''' that.
    ''' </summary>
    Public Shared Sub backup(ByVal wTela As System.Windows.Forms.IWin32Window,
                             ByVal oForm As FormFechamentoDiario,
                             ByVal bMsg As Boolean,
                             ByVal bEscolhe As Boolean,
                             ByVal bVerAutori As Boolean,
                             ByVal bAutomatico As Boolean)
        Dim oCmdBase As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oSave As System.Windows.Forms.SaveFileDialog = New SaveFileDialog
        Dim sCaminhoFile As String
        sCaminhoFile = New String(String.Empty)
        Dim sTitulo As New String(String.Empty)
        Dim sTabelaOnLine As New String(String.Empty)
        Dim sVerConexao As New String(String.Empty)
        Dim sIpFix As New String(String.Empty)
        Dim sMsgPing As New String(String.Empty)
        Dim oServerName As Conexao.Util.Server = New Conexao.Util.Server
        Dim oFrmShowAlert As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert
        Dim oData As Auxiliares.Data = New Auxiliares.Data
        Dim oCon As New Object

        Dim oObjSql As New Conexao.ADOSeven.GenericSql
        Dim bRetLocal As Boolean
        Dim bOk As Boolean
        Dim oAction As DialogResult = Nothing
        Dim oDs As DataTable = New DataTable
        Try

            ' bOk stays True unless the user chooses to go on after a failed backup; it later
            ' decides whether the online log is attempted.
            bRetLocal = False
            bOk = True

            ' Opens the local connection. Everything below, including the permission check and the
            ' backup command, uses the connection object filled into oCon here. If this returns
            ' False, the method ends silently.
            If (ProPublicas.VerDadosInicial(wTela,
                                oServerName,
                                oCon,
                                False,
                                False,
                                sTitulo, True,
                                True, False, Auxiliares.Auxiliar.TipoConexao.tcLocal, False)) Then
                oCmdBase.Connection = oCon

                ' The flag is read the other way round from its name: False skips the check and
                ' counts as authorized, while True asks Autoriza_Modulo_Funcao about function 321
                ' for the current user and store.
                If bVerAutori = False Then
                    bVerAutori = True
                Else
                    bVerAutori = Conexao.Permissao.Autoriza_Modulo_Funcao(321, ProPublicas.sUser, ProPublicas.sCodLoja, oCmdBase.Connection, False, "", False)
                End If

                If bVerAutori Then
                    ' The backup is refused when the configured server address is not accepted by
                    ' IsLocalHost. Automatic runs only write to the error log, and interactive
                    ' runs only show the message; either way the method returns before any file is
                    ' touched.
                    If Not IsLocalHost(oServerName.sIP) Then
                        If bAutomatico Then
                            Auxiliares.Publicas.objLogERR.LogSimples("FechamentoDiario.ClassBackup.backup: " & vbCrLf &
                            "Não é Possível Realizar o BACK-UP Automático no" & vbCrLf &
                            "Servidor " & oServerName.sIP & " Banco " & oServerName.sBD & vbCrLf &
                            "Efetue BACK-UP Diretamente pelo Banco de Dados !" & vbCrLf)

                        End If

                        If Not bAutomatico Then
                            MessageBox.Show(wTela, "Não é Possível Realizar o BACK-UP Automático no" & vbCrLf &
                            "Servidor " & oServerName.sIP & " Banco " & oServerName.sBD & vbCrLf &
                            "Efetue BACK-UP Diretamente pelo Banco de Dados !",
                            "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)

                        End If

                        Exit Sub

                    End If

                    ' Defaults to No (Button2), so pressing Enter cancels the backup.
                    If bMsg Then
                        If MessageBox.Show(wTela, "Somente será Efetuado Backup do Banco de Dados Local !" & vbCrLf &
                                  "Continuar ?", "Atenção", Windows.Forms.MessageBoxButtons.YesNo,
                                  MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                    End If

                    ' Default folder. Without the dialog, the file becomes this folder plus
                    ' DTA_FATURAMENTO formatted by oData.DToS plus ".bak", so one file exists per
                    ' billing date.
                    sCaminhoFile = "c:\backup\"

                    ' The dialog neither checks for an existing file nor for an existing path; the
                    ' folder is created further down if missing.
                    If bEscolhe Then
                        oSave.DefaultExt = "bak"
                        oSave.AddExtension = True
                        oSave.CheckFileExists = False
                        oSave.CheckPathExists = False
                        oSave.FileName = oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))) & ".bak"
                        oSave.InitialDirectory = sCaminhoFile

                        oAction = oSave.ShowDialog(wTela)

                        sCaminhoFile = oSave.FileName
                    Else
                        ' Setting OK here means the Cancel test below can only stop a run in which
                        ' the dialog was shown.
                        oAction = DialogResult.OK
                        sCaminhoFile = sCaminhoFile & oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))) & ".bak"
                    End If

                    If oAction = DialogResult.Cancel Then Exit Sub

                    ' The folder and the stale file are handled on this machine, while BACKUP ...
                    ' TO DISK is resolved by the SQL Server instance on its own file system.
                    If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(sCaminhoFile)) Then
                        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sCaminhoFile))
                    End If

                    ' An existing file with the same name is deleted first, so each run leaves a
                    ' file holding only this backup ("with init" also overwrites backup sets
                    ' already in it).
                    If System.IO.File.Exists(sCaminhoFile) Then
                        System.IO.File.Delete(sCaminhoFile)
                    End If

                    If oForm IsNot Nothing Then
                        oForm.DisplayList("Efetuando Backup", True, "N")
                    End If

                    If bMsg Then
                        oFrmShowAlert.lblMSG.Text = "Efetuando Backup do Banco"
                        oFrmShowAlert.Show(wTela)
                        oFrmShowAlert.Refresh()
                        oFrmShowAlert.lblMSG.Refresh()
                    End If

                    Try
                        ' @BANCO is sized to the raw name length, which still fits after quote
                        ' escaping. For example, a name Loja'1 (6 chars) becomes the literal
                        ' 'Loja''1', which SQL reads back as 6 characters. The file path is
                        ' escaped the same way.
                        oCmdBase.CommandText = " DECLARE @BANCO VARCHAR(" & oServerName.sBD.Length & ") " & vbCrLf &
                            " SELECT @BANCO = '" & oServerName.sBD.Replace("'", "''") & "'" & vbCrLf

                        oCmdBase.CommandText &= " BACKUP DATABASE @BANCO " & vbCrLf &
                            " TO DISK = '" & sCaminhoFile.Replace("'", "''") & "'  with init"

                        ' Runs on a worker thread so the alert window keeps painting during a long
                        ' backup. A False result is turned into an exception so that the catch
                        ' below handles every failure alike.
                        If Not THGenericExecSqlNonQuery(oCmdBase, True, False, False, False) Then
                            Throw New Exception("Erro ao Fazer o Backup do Banco Local !")
                        End If

                        If oForm IsNot Nothing Then
                            oForm.DisplayList("Backup Efetuado com Sucesso", True, "N")
                            oForm.DisplayList("Gravando Log Usuário/Backup", True, "N")
                        End If

                        ' Writes the success log entry through the local connection, stamped with
                        ' DTA_FATURAMENTO as formatted by DToST.
                        Conexao.Util.Registra_Ocor("Usuário Fez Backup do Banco de Dados Local, Caminho " & sCaminhoFile & " Maquina " & My.Computer.Name & "!",
                                                oData.DToST(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False),
                                                sTitulo,
                                                "2",
                                                sTitulo,
                                                ProPublicas.sUser, oCmdBase.Connection)
                        If oForm IsNot Nothing Then
                            oForm.DisplayList("Gravando Log Usuário/Backup (Ok)", True, "M")
                        End If


                    Catch ex As Exception
                        If oForm IsNot Nothing Then
                            oForm.DisplayList("ERRO ao Efetuar Backup", True, "N")
                            oForm.DisplayList("   " & ex.ToString, False, "N")
                        End If

                        ' Only an interactive run can go on after a failed backup, and only when
                        ' the user answers Yes. Then bOk becomes False and the error itself is
                        ' logged. Otherwise the rethrow reaches the outer catch, which logs it
                        ' (automatic) or replaces it with a fixed message.
                        If Not bAutomatico AndAlso (MessageBox.Show(wTela, "Erro ao Fazer o Backup do Banco Local !" & vbCrLf &
                                  "Continua Mesmo Assim ?", "Atenção", Windows.Forms.MessageBoxButtons.YesNo,
                                  MessageBoxIcon.Warning)) = Windows.Forms.DialogResult.Yes Then

                            If oForm IsNot Nothing Then
                                oForm.DisplayList("Continuar Fechamento sem Backup", True, "N")
                                oForm.DisplayList("Gravando Log Usuário/Backup: Erro", True, "N")
                            End If

                            bOk = False

                            Conexao.Util.Registra_Ocor("Erro ao Fazer Backup do Banco de Dados Local, Caminho " & sCaminhoFile & " Maquina " & My.Computer.Name & "!" & ex.Message,
                                            oData.DToST(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False),
                                            sTitulo,
                                            "2",
                                            sTitulo,
                                            ProPublicas.sUser, oCon)

                            If oForm IsNot Nothing Then
                                oForm.DisplayList("Gravando Log Usuário/Backup: Erro (Ok)", True, "M")
                            End If
                        Else
                            Throw New Exception("Erro ao Fazer Backup " & vbCrLf & ex.Message)
                        End If
                    End Try


                    Try
                        ' The online log step runs only after a successful backup and only when
                        ' ProPublicas.VerBancos returns False.
                        If bOk AndAlso Not ProPublicas.VerBancos() Then

                            ' A fresh Server object keeps the local server's values from being
                            ' reused for the online connection.
                            oServerName = New Conexao.Util.Server

                            ' Reads the ping switch from online.ini and the address from
                            ' dados.cfg, both in the current directory. The address is then passed
                            ' through objAUX.Cript before use.
                            Auxiliares.Publicas.objINI.VarIni("PING", "Verifica", sVerConexao, CurDir() + "\online.ini", "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "IP", sIpFix, CurDir() + "\dados.cfg", "RW")

                            sIpFix = Auxiliares.Publicas.objAUX.Cript(sIpFix, "X"c)

                            sTabelaOnLine = sIpFix

                            sTabelaOnLine = sIpFix.Replace(".", "")

                            If (sTabelaOnLine.IndexOf(",") < 0 AndAlso Auxiliares.Publicas.objAUX.TestNumero(sTabelaOnLine)) Then
                                ' sVerConexao equal to "S", in any case, is passed as True.
                                ' sMsgPing receives the ping message but is not used afterwards.
                                bRetLocal = Conexao.ADOSeven.IsConnectedToInternet(sIpFix, (sVerConexao.ToUpper = "S"), sMsgPing)
                            End If

                            If bRetLocal Then

                                ' Connects with tcShopOnLine into oCon, writes the same success
                                ' entry there and disconnects. If this connection fails, nothing
                                ' is logged.
                                If ProPublicas.VerDadosInicial(wTela,
                                                   oServerName,
                                                   oCon,
                                                   False,
                                                   False,
                                                   sTitulo, False,
                                                   True, False, Auxiliares.Auxiliar.TipoConexao.tcShopOnLine, False) Then

                                    Conexao.Util.Registra_Ocor("Usuário Fez Backup do Banco de Dados Local, Caminho " & sCaminhoFile & " Maquina " & My.Computer.Name & "!",
                                                oData.DToST(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False),
                                                sTitulo,
                                                "2",
                                                sTitulo,
                                                ProPublicas.sUser, oCon)
                                    ProPublicas.DesconectarBase(oCon)

                                End If

                            Else

                                Conexao.Util.Registra_Ocor("Não Foi Possível Registrar Log de Backup no Banco de Dados Online " & sCaminhoFile & " Maquina " & My.Computer.Name & "!",
                                                oData.DToST(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False),
                                                sTitulo,
                                                "2",
                                                sTitulo,
                                                ProPublicas.sUser, oCmdBase.Connection)

                            End If
                        End If
                    Catch ex As Exception
                        ' Failures in the online log step never stop the method; they are shown on
                        ' the form and recorded through the local command connection.
                        If oForm IsNot Nothing Then
                            oForm.DisplayList("ERRO Registrar Log de Backup", True, "N")
                            oForm.DisplayList("   " & ex.ToString, False, "N")
                        End If

                        Conexao.Util.Registra_Ocor("Não Foi Possível Registrar Log de Backup no Banco de Dados Online " & sCaminhoFile & " Maquina " & My.Computer.Name & "!" &
                                                                        vbCrLf & ex.Message,
                                                oData.DToST(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False),
                                                sTitulo,
                                                "2",
                                                sTitulo,
                                                ProPublicas.sUser, oCmdBase.Connection)
                    End Try

                    ' Closes the alert window on the normal path; the Finally closes it again and
                    ' also clears the reference.
                    Auxiliares.Auxiliar.FechaShow(oFrmShowAlert)

                Else
                    MessageBox.Show(wTela, "Usuário não Autorizado !",
                                   "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Any exception escaping the steps above lands here. Automatic runs only log it and
            ' return normally. Interactive runs get a fixed message about the local database,
            ' whatever the real cause was.
            If bAutomatico Then
                Auxiliares.Publicas.objLogERR.LogSimples("FechamentoDiario.ClassBackup: " & ex.Message & vbCrLf)
            End If
            If Not bAutomatico Then
                Throw New Exception("Não é Possível Realizar o BACK-UP Automático, Banco Local Não Está Acessível. Efetue BACK-UP Manualmente !")
            End If
        Finally
            Auxiliares.Auxiliar.FechaShowAndNull(oFrmShowAlert)
        End Try
    End Sub

    Private Shared Function IsInRange(ByVal startIpAddr As String,
                                ByVal endIpAddr As String,
                                ByVal address As String) As Boolean

        Dim ipStart As Long = BitConverter.ToInt32(System.Net.IPAddress.
                                                   Parse(startIpAddr).GetAddressBytes().
                                                   Reverse().ToArray(), 0)

        Dim ipEnd As Long = BitConverter.ToInt32(System.Net.IPAddress.
                                                 Parse(endIpAddr).GetAddressBytes().
                                                 Reverse().ToArray(), 0)

        Dim ip As Long = BitConverter.ToInt32(System.Net.IPAddress.
                                              Parse(address).GetAddressBytes().
                                              Reverse().ToArray(), 0)

        Return ip >= ipStart AndAlso ip <= ipEnd

    End Function


    Private Shared Function IsLocalHost(ByVal sHOST As String) As Boolean
        Dim bRet As Boolean = False

        Try
            sHOST = (If(sHOST, "")).Trim

            If sHOST <> String.Empty AndAlso sHOST.Count > 4 Then

                Dim nIndex As Integer = sHOST.IndexOf(",")

                If nIndex > -1 Then
                    sHOST = sHOST.Substring(0, nIndex)
                End If

                nIndex = sHOST.IndexOf("\")

                If nIndex > -1 Then
                    sHOST = sHOST.Substring(0, nIndex)
                End If

                nIndex = sHOST.IndexOf("/")

                If nIndex > -1 Then
                    sHOST = sHOST.Substring(0, nIndex)
                End If

                sHOST = sHOST.Trim
            End If

            ' A 4-character value skips the trimming above but still reaches the lookup, since
            ' only the length test differs.
            If sHOST <> String.Empty AndAlso sHOST.Count > 3 Then
                bRet = IsLocalIpAddress(sHOST)
            End If

        Catch ex As Exception

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Resolves both the server host and this machine. Only non-IPv6 server addresses that answer a
    ''' ping are considered. Such an address counts as local if it is loopback, equals one of this
    ''' machine's addresses, or shares its first three octets with one of them. Any exception gives
    ''' False.
    ''' </summary>
    Private Shared Function IsLocalIpAddress(ByVal host As String) As Boolean
        Try
            '      get host IP addresses 
            Dim hostIPs As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(host)
            '      get local IP addresses 
            Dim localIPs As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())

            '      test if any host IP equals to any local IP or to localhost 
            For Each hostIP As System.Net.IPAddress In hostIPs


                If hostIP.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetworkV6 Then

                    Dim ping As System.Net.NetworkInformation.Ping = New System.Net.NetworkInformation.Ping()
                    Dim reply As System.Net.NetworkInformation.PingReply


                    Dim sIpLocal As String()
                    Dim sIpLocalFirst As String
                    Dim sIpLocalLast As String

                    ' Uses the default ping timeout. A server that does not answer is treated as
                    ' not local, even if it is on this machine's network.
                    reply = ping.Send(hostIP)
                    ping.Dispose()

                    If reply.Status = Net.NetworkInformation.IPStatus.Success Then
                        '      is localhost 
                        If System.Net.IPAddress.IsLoopback(hostIP) Then Return True
                        '      is local address 
                        sIpLocal = hostIP.ToString().Split(".")
                        sIpLocal(3) = "1"

                        sIpLocalFirst = String.Join(".", sIpLocal)

                        sIpLocal = hostIP.ToString().Split(".")
                        sIpLocal(3) = "255"

                        sIpLocalLast = String.Join(".", sIpLocal)


                        For Each localIP As System.Net.IPAddress In localIPs
                            If hostIP.Equals(localIP) Then
                                Return True
                            Else
                                If IsInRange(sIpLocalFirst, sIpLocalLast, localIP.ToString()) Then
                                    Return True
                                End If

                            End If
                        Next
                    End If

                End If
            Next
        Catch
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Every step needs confirmation. The user is first warned that master access is required, then
    ''' that later data will be lost, then that only the local database is restored. Exceptions are
    ''' rethrown with the "Erro Restauração" prefix.
    ''' </summary>
    Public Shared Sub Restauracao(ByVal wTela As System.Windows.Forms.IWin32Window)
        Dim oCmdBase As Conexao.GenericCommand = New Conexao.GenericCommand
        Dim oOpen As System.Windows.Forms.OpenFileDialog = New OpenFileDialog
        Dim sCaminhoFile As String
        sCaminhoFile = New String(String.Empty)
        Dim sTitulo As New String(String.Empty)
        Dim oServerName As Conexao.Util.Server = New Conexao.Util.Server
        Dim oFrmShowAlert As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert
        Dim oData As Auxiliares.Data = New Auxiliares.Data
        Dim oCon2 As New Object
        Dim oObjSql As New Conexao.ADOSeven.GenericSql
        Dim oConMaster As New SqlClient.SqlConnection
        Try

            If MessageBox.Show(wTela, "Para esta Função o Usuário do Banco tem que ter" & vbCrLf &
                       "Acesso ao Banco Master !" & vbCrLf &
                       "Continuar ?", "Atenção", Windows.Forms.MessageBoxButtons.YesNo,
                       MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            ' Opens the local connection only to check permission (function 0) for the current
            ' user and store. That connection is released before the restore runs.
            If (ProPublicas.VerDadosInicial(wTela,
                                oServerName,
                                oCmdBase.Connection,
                                False,
                                False,
                                sTitulo, True,
                                True, False, Auxiliares.Auxiliar.TipoConexao.tcLocal, False)) Then
                If Conexao.Permissao.Autoriza_Modulo_Funcao(0, ProPublicas.sUser, ProPublicas.sCodLoja, oCmdBase.Connection, True, "", False) Then
                    If MessageBox.Show(wTela, "Você Perderá todas as Informações Efetuadas após esse Backup !" & vbCrLf &
                                       "Continuar ?", "Atenção", Windows.Forms.MessageBoxButtons.YesNo,
                                       MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If

                    If MessageBox.Show(wTela, "Somente será Restaurado o Backup do Banco de Dados Local !" & vbCrLf &
                                      "Continuar ?", "Atenção", Windows.Forms.MessageBoxButtons.YesNo,
                                      MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If


                    ' A separate master connection is built from the server's master user and
                    ' password. Running from master lets the restore replace the target database
                    ' while no command of this program is using it.
                    oConMaster.ConnectionString = "DATA SOURCE=" & oServerName.sIP & ";Initial Catalog=master;" & "User Id=" & oServerName.sUserMaster &
                       ";Password=" & oServerName.sPWDMaster & ";"
                    oConMaster.Open()
                    If oConMaster.State = ConnectionState.Closed Then
                        MessageBox.Show(wTela, "Não foi Possivel Conectar ao Banco de Dados Master !",
                                   "Atenção", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Disconnecting the local connection before switching oCmdBase to master keeps
                    ' this program's own session from being one of those holding the target
                    ' database.
                    ProPublicas.DesconectarBase(oCmdBase.Connection)
                    oCmdBase.Connection = oConMaster

                    sCaminhoFile = "c:\backup\"

                    ' Creates the default folder so the dialog can open in it.
                    If Not System.IO.Directory.Exists(sCaminhoFile) Then
                        System.IO.Directory.CreateDirectory(sCaminhoFile)
                    End If

                    oOpen.DefaultExt = "bak"
                    oOpen.AddExtension = True
                    oOpen.CheckFileExists = True
                    oOpen.CheckPathExists = True
                    oOpen.FileName = oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))) & ".bak"
                    oOpen.InitialDirectory = sCaminhoFile

                    If oOpen.ShowDialog(wTela) = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If

                    sCaminhoFile = oOpen.FileName

                    ' Checked again after the dialog; the answer to this message box is not used,
                    ' and the method just returns.
                    If Not System.IO.File.Exists(sCaminhoFile) Then
                        MessageBox.Show(wTela, "Arquivo " & sCaminhoFile & " Inexistente !", "Atenção", Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    oFrmShowAlert.lblMSG.Text = "Efetuando Restauração do Banco"
                    oFrmShowAlert.Show(wTela)
                    oFrmShowAlert.Refresh()
                    oFrmShowAlert.lblMSG.Refresh()


                    ' Collects the SPIDs of every session whose database is the target, numbers
                    ' them 1..n with ROW_NUMBER, and loops to build one "KILL n" line per session,
                    ' run with SP_SQLEXEC. For example, sessions 53 and 61 give "KILL 53" and
                    ' "KILL 61". With no sessions, @TAMANHO is 0 and the loop is skipped. The
                    ' PRINTs are only diagnostics.
                    oCmdBase.CommandText = "  DECLARE @PROCESSO AS VARCHAR(MAX), @CONTADOR AS BIGINT , @TAMANHO BIGINT, @AUX BIGINT, @BANCO VARCHAR(" &
                        oServerName.sBD.Length & ") " & vbCrLf &
                        "  " & vbCrLf &
                        " SELECT @BANCO = '" & oServerName.sBD.Replace("'", "''") & "'" & vbCrLf &
                        " " & vbCrLf &
                        "  CREATE TABLE #PROCESSO( " & vbCrLf &
                        " 			  SPID BIGINT, " & vbCrLf &
                        " 			  ID BIGINT) " & vbCrLf &
                        "  " & vbCrLf &
                        " INSERT INTO #PROCESSO( " & vbCrLf &
                        " SPID, " & vbCrLf &
                        " ID) " & vbCrLf &
                        " (( SELECT " & vbCrLf &
                        "   P.SPID, " & vbCrLf &
                        "   ROW_NUMBER() OVER (ORDER BY SPID) " & vbCrLf &
                        "   FROM SYS.SYSPROCESSES P " & vbCrLf &
                        "   LEFT OUTER JOIN SYS.DATABASES D ON " & vbCrLf &
                        "   D.DATABASE_ID = P.DBID " & vbCrLf &
                        "   WHERE " & vbCrLf &
                        "   D.NAME = '" & oServerName.sBD.Replace("'", "''") & "')) " & vbCrLf &
                        "  " & vbCrLf &
                        "   SELECT @CONTADOR = 1, @TAMANHO = (SELECT COUNT(*) FROM #PROCESSO), @PROCESSO = '' " & vbCrLf &
                        "   PRINT CONVERT(VARCHAR, @CONTADOR) " & vbCrLf &
                        "   PRINT CONVERT(VARCHAR, @TAMANHO) " & vbCrLf &
                        "  WHILE @CONTADOR <= @TAMANHO  " & vbCrLf &
                        "    " & vbCrLf &
                        "  BEGIN " & vbCrLf &
                        " 	SELECT @PROCESSO = @PROCESSO + 'KILL ' + CONVERT(VARCHAR, (SELECT SPID FROM #PROCESSO WHERE ID = @CONTADOR)) + CHAR(10) + CHAR(13) " & vbCrLf &
                        " 	 " & vbCrLf &
                        " 	SELECT @CONTADOR = @CONTADOR + 1 " & vbCrLf &
                        "  END " & vbCrLf &
                        "  " & vbCrLf &
                        "  DROP TABLE #PROCESSO " & vbCrLf &
                        "  PRINT @PROCESSO " & vbCrLf &
                        "  EXEC SP_SQLEXEC @PROCESSO " & vbCrLf


                    ' Appended to the same batch, so the restore runs right after the kills.
                    ' REPLACE overwrites the existing database, and RECOVERY brings it online at
                    ' once.
                    oCmdBase.CommandText &= " RESTORE DATABASE @BANCO " & vbCrLf &
                            " FROM DISK = '" & sCaminhoFile.Replace("'", "''") & "'" & vbCrLf &
                            " WITH RECOVERY , REPLACE " & vbCrLf

                    ' If the restore fails, no log entry is written, and the method falls through
                    ' to closing the alert.
                    If THGenericExecSqlNonQuery(oCmdBase, True, False, False, False) Then

                        ' Reconnects to the freshly restored local database through oConMaster
                        ' and, on success, writes the restore log through it. Otherwise the entry
                        ' goes through whatever connection oCmdBase still holds.
                        oServerName = New Conexao.Util.Server
                        If ProPublicas.VerDadosInicial(wTela, oServerName, oConMaster, False, False, sTitulo, False, True, False, Auxiliares.Auxiliar.TipoConexao.tcLocal, False) Then
                            oCmdBase.Connection = oConMaster
                        End If
                        Conexao.Util.Registra_Ocor("Usuário Restaurou Backup do Banco de Dados Local!",
                                                    oData.DToST(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False),
                                                    sTitulo,
                                                    "2",
                                                    sTitulo,
                                                    ProPublicas.sUser, oCmdBase.Connection)
                        oServerName = New Conexao.Util.Server
                        ' Writes the same entry through an online connection when one can be
                        ' opened, then disconnects it. No internet check is made first, unlike in
                        ' backup.
                        If ProPublicas.VerDadosInicial(wTela, oServerName, oCon2, False, False, sTitulo, False, True, False, Auxiliares.Auxiliar.TipoConexao.tcShopOnLine, False) Then

                            Conexao.Util.Registra_Ocor("Usuário Restaurou Backup do Banco de Dados Local!",
                                                        oData.DToST(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False),
                                                        sTitulo,
                                                        "2",
                                                        sTitulo,
                                                        ProPublicas.sUser, oCon2)
                            ProPublicas.DesconectarBase(oCon2)
                        End If
                    End If

                    Auxiliares.Auxiliar.FechaShow(oFrmShowAlert)
                Else
                    MessageBox.Show(wTela, "Usuário Não Autorizado !",
                                   "Atenção", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                End If

            End If
        Catch ex As Exception
            Throw New Exception("Erro Restauração" & vbCrLf & ex.Message)
        Finally

            ' Runs on every exit path, including the early Exit Subs after the master connection
            ' was opened, so that connection is closed whenever it is left open.
            Auxiliares.Auxiliar.FechaShow(oFrmShowAlert)
            If oConMaster.State <> ConnectionState.Closed Then
                oConMaster.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Wraps GenericExecSqlNonQuery so a long BACKUP or RESTORE runs off the UI thread, and returns
    ''' its result. The trailing flags are passed through unchanged.
    ''' </summary>
    Private Shared Function THGenericExecSqlNonQuery(ByVal oCommand As Conexao.GenericCommand,
                                              ByVal bDisplayMessage As Boolean,
                                              Optional ByVal bQtdRow As Boolean = False,
                                              Optional ByVal bTimer As Boolean = True,
                                              Optional ByVal bTransaction As Boolean = True) As Boolean

        Dim oTh As System.Threading.Thread
        Dim oObjSql As New Conexao.ADOSeven.GenericSql
        Dim bRet As Boolean = False

        Try

            ' bRet is captured by the lambda and is written only by the worker; it is read after
            ' the wait loop sees the thread end.
            oTh = New Threading.Thread(Sub()
                                           Try
                                               bRet = oObjSql.GenericExecSqlNonQuery(oCommand, bDisplayMessage, bQtdRow, bTimer, bTransaction)
                                           Catch ex As Exception
                                               bRet = False
                                               ' Exceptions inside the worker become False. The
                                               ' optional message box is shown from the worker
                                               ' thread without an owner window.
                                               If bDisplayMessage Then
                                                   MessageBox.Show("THGenericExecSqlNonQuery" & vbCrLf & ex.ToString)
                                               End If
                                           End Try
                                       End Sub)

            oTh.Start()
            ' Polls every 500 ms and pumps Windows messages so the alert window keeps repainting.
            ' This also lets the caller's UI handle input while the command is still running.
            Do While oTh.IsAlive
                Call Threading.Thread.Sleep(500)
                Call Application.DoEvents()
            Loop
            oTh = Nothing
        Catch ex As Exception
            ' Only failures in creating or starting the thread reach here; command errors are
            ' handled inside the worker.
            bRet = False
        End Try

        Return bRet

    End Function

End Class
