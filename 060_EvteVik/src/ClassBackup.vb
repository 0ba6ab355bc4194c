' Makes a SQL Server backup of the local database to a .bak file and restores the database from
' such a file, from a Windows Forms screen. Both routines first call VerDadosInicial to get server
' data and a connection, check user permission with Permissao.Autoriza_Modulo_Funcao and name the
' default file from the company's billing date in drEmpresa. The backup runs BACKUP DATABASE on
' the local connection, records the event with Registra_Ocor and then, where possible, records it
' again on an online connection. The restore switches to a separate connection on master, ends the
' sessions using the database, runs RESTORE with REPLACE, reconnects and logs locally and online.
Imports System.Data.SqlClient
Imports System.IO
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Conexao.Util
Imports Almevik.ProPublicas

''' <summary>
''' Holds only Shared procedures and no fields, so both routines read values from outside this
''' class: drEmpresa, sCodLoja and Almevik.ProPublicas.sUser.
''' </summary>
Public Class ClassBackup

    ''' <summary>
    ''' bMsg turns on the confirmation prompt and the progress window, bEscolhe lets the user pick
    ''' the file, and bVerAutori decides whether the permission check runs at all.
    ''' </summary>
    Overloads Shared Sub backup(ByVal wTela As IWin32Window, ByVal bMsg As Boolean, ByVal bEscolhe As Boolean, ByVal bVerAutori As Boolean)

        Dim objSQL As New GenericCommand
        Dim savBack As New SaveFileDialog()
        Dim sCaminho As String = New String(String.Empty)
        Dim sDescConn As String = New String(String.Empty)
        Dim sIP_Online As String = New String(String.Empty)
        Dim sIP_Cfg As String = New String(String.Empty)
        Dim sIP_Aux As String = New String(String.Empty)
        Dim sRetConn As String = New String(String.Empty)
        Dim objServidor As Server = New Util.Server
        Dim objAguarde As New FrmShowAlert
        Dim objDt As New Data
        ' Late-bound holder handed to VerDadosInicial and afterwards used as the command's
        ' connection; it is reused later for the online connection.
        Dim conAux = New Object()
        Dim objAdo As New GenericSql
        Dim bConected As Boolean
        Dim bRegOnline As Boolean
        Dim result As System.Windows.Forms.DialogResult = New System.Windows.Forms.DialogResult()
        '
        Try
            ' bRegOnline starts True and is cleared only when the user chooses to go on after a
            ' failed backup, so no online "backup done" entry is written for a backup that did not
            ' happen.
            bConected = False
            bRegOnline = True
            '
            If VerDadosInicial(wTela, objServidor, conAux, , , sDescConn, True) Then
                '
                objSQL.Connection = conAux
                '
                If Not bVerAutori Then
                    ' False means the caller skips the check, so the flag is simply turned True;
                    ' True runs the permission query with code 0 against the local connection.
                    bVerAutori = True
                Else
                    bVerAutori = Permissao.Autoriza_Modulo_Funcao(0, Almevik.ProPublicas.sUser, sCodLoja, objSQL.Connection, True, "")
                End If
                '
                If bVerAutori Then
                    '
                    If bMsg Then
                        ' Button2 is the default, so pressing Enter answers No and cancels.
                        If MessageBox.Show(wTela, "Somente Sera Efetuado Backup do Banco de Dados Local! Continua?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                    '
                    sCaminho = "c:\backup\"
                    '
                    If bEscolhe = True Then
                        ' Neither file nor folder has to exist yet, so a new name or a new folder
                        ' can be typed; the folder is created below.
                        savBack.DefaultExt = "bak"
                        savBack.AddExtension = True
                        savBack.CheckFileExists = False
                        savBack.CheckPathExists = False
                        ' Suggested name is the billing date formatted by objDt.DToS plus ".bak".
                        savBack.FileName = objDt.DToS(drEmpresa("DTA_FATURAMENTO")) & ".bak"
                        savBack.InitialDirectory = sCaminho
                        result = savBack.ShowDialog(wTela)
                        '
                        sCaminho = savBack.FileName
                    Else
                        ' Forced to OK so the Cancel test below lets the automatic path through.
                        result = DialogResult.OK
                        ' Builds c:\backup\ followed by the DToS text and ".bak", with no prompt.
                        sCaminho = sCaminho & objDt.DToS(drEmpresa("DTA_FATURAMENTO")) & ".bak"
                    End If
                    '
                    If result = DialogResult.Cancel Then
                        Exit Sub
                    End If
                    '
                    If Not Directory.Exists(Path.GetDirectoryName(sCaminho)) Then
                        ' Covers both branches, since a typed path may point to a folder that does
                        ' not exist.
                        Directory.CreateDirectory(Path.GetDirectoryName(sCaminho))
                    End If
                    '
                    If File.Exists(sCaminho) Then
                        ' BACKUP without INIT appends to an existing media file, so deleting it
                        ' first leaves the file with this single backup set, which a later RESTORE
                        ' reads.
                        File.Delete(sCaminho)
                    End If
                    '
                    If bMsg Then
                        ' The progress window appears only in interactive mode; it is closed both
                        ' after the work and in Finally.
                        objAguarde.lblMSG.Text = "Efetuando Backup do Banco"
                        objAguarde.Show(wTela)
                        objAguarde.Refresh()
                        objAguarde.lblMSG.Refresh()
                    End If

                    ' Inner Try lets a failed backup become a user choice instead of ending the
                    ' routine.
                    Try
                        ' The name goes into a variable sized to the raw name, with single quotes
                        ' doubled so the literal stays valid; for a name AB'C the script gets
                        ' VARCHAR(4) and 'AB''C', which SQL Server reads back as the four
                        ' characters AB'C.
                        objSQL.CommandText = " DECLARE @BANCO VARCHAR(" & objServidor.sBD.Length & ") " & vbNewLine & _
                                             " SELECT @BANCO = '" & objServidor.sBD.Replace("'", "''") & "'" & vbNewLine
                        ' The path is escaped the same way; it is resolved by the SQL Server
                        ' service, so it names a place on the server's disks.
                        objSQL.CommandText += " BACKUP DATABASE @BANCO " & vbNewLine & _
                                              " TO DISK = '" & sCaminho.Replace("'", "''") & "'"
                        ' Runs on the local connection set up by VerDadosInicial.
                        objAdo.GenericExecSqlNonQuery(objSQL)
                        ' Logs the path and machine name on the local connection, with the billing
                        ' date formatted by DToST.
                        Registra_Ocor("Usuário Fez Backup do Banco de Dados Local, Caminho " & sCaminho & " Maquina " & My.Computer.Name & "!", objDt.DToST(drEmpresa("DTA_FATURAMENTO")), sDescConn, "2", sDescConn, Almevik.ProPublicas.sUser, objSQL.Connection)
                    Catch ex As Exception
                        ' Yes keeps going without a backup and writes the error to the log; No
                        ' rethrows, and the outer Catch wraps the message once more under "Erro
                        ' Backup".
                        If MessageBox.Show(wTela, "Erro ao Fazer o Backup do Banco Local !" & vbNewLine & _
                                           "Continua Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.Yes Then
                            bRegOnline = False
                            Registra_Ocor("Erro ao Fazer Backup do Banco de Dados Local, Caminho " & sCaminho & " Maquina " & My.Computer.Name & "!" & ex.Message, objDt.DToST(drEmpresa("DTA_FATURAMENTO")), sDescConn, "2", sDescConn, Almevik.ProPublicas.sUser, conAux)
                        Else
                            Throw New Exception("Erro ao Fazer Backup " & vbNewLine & _
                                                ex.Message)
                        End If
                    End Try
                    '****************************************************
                    '* Registra na Base Online
                    '****************************************************
                    Try
                        ' The online step runs only when the backup succeeded or was never in
                        ' doubt, and VerBancos returns False.
                        If bRegOnline AndAlso Not VerBancos() Then
                            '
                            objServidor = Nothing
                            '
                            objINI.VarIni("PING", "Verifica", sIP_Online, CurDir() & "\online.ini", "RW")
                            ' Fills sIP_Cfg from dados.cfg in the current directory; the value is
                            ' passed through objAUX.Cript before use.
                            objINI.VarIni("IXROVEL", "IP", sIP_Cfg, CurDir() & "\dados.cfg", "RW")
                            '
                            sIP_Cfg = objAUX.Cript(sIP_Cfg, "X"c)
                            '
                            sIP_Aux = sIP_Cfg
                            '
                            sIP_Aux = sIP_Cfg.Replace(".", "")
                            '
                            If sIP_Aux.IndexOf(",") < 0 AndAlso objAUX.TestNumero(sIP_Aux) Then
                                bConected = IsConnectedToInternet(sIP_Cfg, sIP_Online.ToUpper = "S", sRetConn)
                            End If
                            '
                            If bConected Then
                                ' objServidor was set to Nothing above, so this call for the
                                ' Online connection type starts without the local server's values;
                                ' conAux is reused for that connection and closed afterwards.
                                If VerDadosInicial(wTela, objServidor, conAux, , , sDescConn, False, , , TipoConexao.Online) Then
                                    '
                                    Registra_Ocor("Usuário Fez Backup do Banco de Dados Local, Caminho " & sCaminho & " Maquina " & My.Computer.Name & "!", objDt.DToST(drEmpresa("DTA_FATURAMENTO")), sDescConn, "2", sDescConn, Almevik.ProPublicas.sUser, conAux)
                                    '
                                    DesconectarBase(conAux)
                                    '
                                End If
                            Else
                                ' With no connection, the failure note goes to the local log,
                                ' because objSQL.Connection still holds the local connection.
                                Registra_Ocor("Não Foi Possível Registrar Log de Backup no Banco de Dados Online " & sCaminho & " Maquina " & My.Computer.Name & "!", objDt.DToST(drEmpresa("DTA_FATURAMENTO")), sDescConn, "2", sDescConn, Almevik.ProPublicas.sUser, objSQL.Connection)
                            End If
                        End If
                    Catch ex As Exception
                        ' Any error in the online step is only logged locally and does not undo or
                        ' stop the completed backup.
                        Registra_Ocor("Não Foi Possível Registrar Log de Backup no Banco de Dados Online " & sCaminho & " Maquina " & My.Computer.Name & "!" & vbNewLine & _
                                      ex.Message, objDt.DToST(drEmpresa("DTA_FATURAMENTO")), sDescConn, "2", sDescConn, Almevik.ProPublicas.sUser, objSQL.Connection)
                    End Try
                    ' Closes the progress window on the normal path.
                    FechaShow(objAguarde)
                    '
                Else
                    ' Shown when the permission query returns False.
                    MessageBox.Show(wTela, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Every error, including the rethrow after the user answered No, reaches the caller
            ' with "Erro Backup" in front of the message.
            Throw New Exception("Erro Backup " & vbNewLine & _
                                ex.Message)
        Finally
            ' Runs on every exit, including the early Exit Sub calls, so the progress window never
            ' stays open.
            FechaShow(objAguarde)
        End Try
        '
    End Sub

    ''' <summary>
    ''' Needs a login with rights on master, because the restore cannot run from a connection that
    ''' is using the database it replaces.
    ''' </summary>
    Overloads Shared Sub Restauracao(ByVal wTela As IWin32Window)

        Dim objSQL As New GenericCommand
        Dim openBack As New OpenFileDialog()
        Dim sCaminho As String = New String(String.Empty)
        Dim sDescConn As String = New String(String.Empty)
        Dim objServidor As Server = New Util.Server
        Dim objAguarde As New FrmShowAlert
        Dim objDt As New Data
        Dim conAux = New Object()
        Dim objAdo As New GenericSql
        ' Separate connection to master: sessions on master are not picked up by the KILL list
        ' below, and the restore needs the target database free.
        Dim connMaster As New SqlConnection

        Try

            ' Button1 is the default here, so Enter answers Yes.
            If MessageBox.Show(wTela, "Para Essa Função o Usuário do Banco Tem Que Ter Acesso ao Banco Master! Continua?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            '
            If VerDadosInicial(wTela, objServidor, objSQL.Connection, , , sDescConn) Then
                '
                If Permissao.Autoriza_Modulo_Funcao(0, Almevik.ProPublicas.sUser, sCodLoja, objSQL.Connection, True, "") Then
                    '
                    If MessageBox.Show(wTela, "Você Perderá Todas as Informações Efetuado Após Esse Backup! Continue?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                        ' Two more prompts follow, each defaulting to No, before anything is
                        ' changed.
                        Exit Sub
                    End If
                    '
                    If MessageBox.Show(wTela, "Somente Sera Restaurado Backup do Banco de Dados Local! Continua?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                    '
                    connMaster.ConnectionString = "DATA SOURCE=" & objServidor.sIP & ";Initial Catalog=master;User Id=" & objServidor.sUser & ";Password=" & objServidor.sPWD & ";"
                    '
                    connMaster.Open()
                    '
                    If connMaster.State = ConnectionState.Closed Then
                        ' Open raises an error on failure, which reaches the outer Catch; this
                        ' branch covers a connection that stays Closed without one.
                        MessageBox.Show(wTela, "Não Foi Possivel Conectar ao Banco de Dados Master!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Exit Sub still passes through Finally, which closes connMaster if it is
                        ' open.
                        Exit Sub
                    End If
                    '
                    DesconectarBase(objSQL.Connection)
                    '
                    objSQL.Connection = connMaster
                    '
                    sCaminho = "c:\backup\"
                    '
                    If Not Directory.Exists(sCaminho) Then
                        ' Created so the dialog can start in the default folder.
                        Directory.CreateDirectory(sCaminho)
                    End If

                    ' Unlike the backup dialog, only an existing file in an existing folder can be
                    ' chosen.
                    openBack.DefaultExt = "bak"
                    openBack.AddExtension = True
                    openBack.CheckFileExists = True
                    openBack.CheckPathExists = True
                    openBack.FileName = objDt.DToS(drEmpresa("DTA_FATURAMENTO")) & ".bak"
                    openBack.InitialDirectory = sCaminho
                    '
                    If openBack.ShowDialog(wTela) = DialogResult.Cancel Then
                        ' Cancel leaves without touching the database.
                        Exit Sub
                    End If
                    '
                    sCaminho = openBack.FileName
                    '
                    If Not File.Exists(sCaminho) Then
                        ' Whichever button is pressed, the routine returns.
                        MessageBox.Show(wTela, "Arquivo " & sCaminho & " Inexistente!", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    '
                    objAguarde.lblMSG.Text = "Efetuando Restauração do Banco"
                    ' Shown before the long restore so the user sees work is under way.
                    objAguarde.Show(wTela)
                    objAguarde.Refresh()
                    objAguarde.lblMSG.Refresh()
                    '
                    objSQL.CommandText = "  DECLARE @PROCESSO AS VARCHAR(MAX), @CONTADOR AS BIGINT , @TAMANHO BIGINT, @AUX BIGINT, @BANCO VARCHAR(" & objServidor.sBD.Length & ") " & vbNewLine & _
                                         "  " & vbNewLine & _
                                         " SELECT @BANCO = '" & objServidor.sBD.Replace("'", "''") & "'" & vbNewLine & _
                                         " " & vbNewLine & _
                                         "  CREATE TABLE #PROCESSO( " & vbNewLine & _
                                         " " & vbTab & vbTab & vbTab & "  SPID BIGINT, " & vbNewLine & _
                                         " " & vbTab & vbTab & vbTab & "  ID BIGINT) " & vbNewLine & _
                                         "  " & vbNewLine & _
                                         " INSERT INTO #PROCESSO( " & vbNewLine & _
                                         " SPID, " & vbNewLine & _
                                         " ID) " & vbNewLine & _
                                         " (( SELECT " & vbNewLine & _
                                         "   P.SPID, " & vbNewLine & _
                                         "   ROW_NUMBER() OVER (ORDER BY SPID) " & vbNewLine & _
                                         "   FROM SYS.SYSPROCESSES P " & vbNewLine & _
                                         "   LEFT OUTER JOIN SYS.DATABASES D ON " & vbNewLine & _
                                         "   D.DATABASE_ID = P.DBID " & vbNewLine & _
                                         "   WHERE " & vbNewLine & _
                                         "   D.NAME = '" & objServidor.sBD.Replace("'", "''") & "')) " & vbNewLine & _
                                         "  " & vbNewLine & _
                                         "   SELECT @CONTADOR = 1, @TAMANHO = (SELECT COUNT(*) FROM #PROCESSO), @PROCESSO = '' " & vbNewLine & _
                                         "   PRINT CONVERT(VARCHAR, @CONTADOR) " & vbNewLine & _
                                         "   PRINT CONVERT(VARCHAR, @TAMANHO) " & vbNewLine & _
                                         "  WHILE @CONTADOR <= @TAMANHO  " & vbNewLine & _
                                         "    " & vbNewLine & _
                                         "  BEGIN " & vbNewLine & _
                                         " " & vbTab & "SELECT @PROCESSO = @PROCESSO + 'KILL ' + CONVERT(VARCHAR, (SELECT SPID FROM #PROCESSO WHERE ID = @CONTADOR)) + CHAR(10) + CHAR(13) " & vbNewLine & _
                                         " " & vbTab & " " & vbNewLine & _
                                         " " & vbTab & "SELECT @CONTADOR = @CONTADOR + 1 " & vbNewLine & _
                                         "  END " & vbNewLine & _
                                         "  " & vbNewLine & _
                                         "  DROP TABLE #PROCESSO " & vbNewLine & _
                                         "  PRINT @PROCESSO " & vbNewLine & _
                                         "  EXEC SP_SQLEXEC @PROCESSO " & vbNewLine
                    ' The script above numbers the sessions on the database with ROW_NUMBER so the
                    ' WHILE loop can take them by ID from 1 to the count; with sessions 53 and 57
                    ' it builds "KILL 53" and "KILL 57", each followed by CHAR(10)+CHAR(13), and
                    ' SP_SQLEXEC runs the text; with no sessions the loop is skipped and an empty
                    ' string is run. REPLACE overwrites the existing database and RECOVERY brings
                    ' it back online.
                    objSQL.CommandText += " RESTORE DATABASE @BANCO " & vbNewLine & _
                                          " FROM DISK = '" & sCaminho.Replace("'", "''") & "'" & vbNewLine & _
                                          " WITH RECOVERY , REPLACE " & vbNewLine
                    '
                    If objAdo.GenericExecSqlNonQuery(objSQL) Then
                        '
                        objServidor = Nothing
                        '
                        If VerDadosInicial(wTela, objServidor, connMaster, , , sDescConn, False) Then
                            ' Reached after a successful restore with objServidor cleared, so the
                            ' server data comes from this VerDadosInicial call; when it returns
                            ' True, connMaster as the call left it becomes the log connection,
                            ' otherwise the master connection set earlier stays.
                            objSQL.Connection = connMaster
                        End If
                        '
                        Util.Registra_Ocor("Usuário Restaurou Backup do Banco de Dados Local!", objDt.DToST(drEmpresa("DTA_FATURAMENTO")), sDescConn, "2", sDescConn, Almevik.ProPublicas.sUser, objSQL.Connection)
                        '
                        objServidor = Nothing
                        '
                        If VerDadosInicial(wTela, objServidor, conAux, , , sDescConn, False, , , TipoConexao.Online) Then
                            '
                            Util.Registra_Ocor("Usuário Restaurou Backup do Banco de Dados Local!", objDt.DToST(drEmpresa("DTA_FATURAMENTO")), sDescConn, "2", sDescConn, Almevik.ProPublicas.sUser, conAux)
                            '
                            DesconectarBase(conAux)
                            '
                        End If
                        '
                    End If
                    '
                    FechaShow(objAguarde)
                Else
                    ' Shown when the permission query returns False; nothing has been changed yet.
                    MessageBox.Show(wTela, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                '
            End If
            '
        Catch ex As Exception
            ' Every error reaches the caller with "Erro Restauração" in front of the message.
            Throw New Exception("Erro Restauração" & vbNewLine & _
                                ex.Message)
        Finally
            FechaShow(objAguarde)
            ' Closes master only if it is still open; the local and online connections were closed
            ' through DesconectarBase earlier.
            If connMaster.State <> ConnectionState.Closed Then
                connMaster.Close()
            End If
        End Try

    End Sub

End Class
