' Opens the program's SQL Server connection from settings kept in Dados.cfg and online.ini under
' the working directory, then can run a database check and load the current store's company row
' into shared state. VerDadosInicial is what the Configuracao and ControlarExecucao methods call
' before each query: it fills and converts the Util.Server fields, connects the object passed in,
' and with bVerificaLoja resolves the store code. Each successful connection copies Dados.cfg to a
' backup, and a later call restores from that backup when the file is missing or lacks IP or
' database. VerificaItensTitulo takes a connection that is already open and gathers the sales and
' item rows behind a title.
Imports System.Resources
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports System.IO
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class ProPublicas

#Region "Dados Inicial"

    ''' <summary>
    ''' sCodLoja and bVerificaLoja are ByRef. With bVerificaLoja, True needs a non-blank store code
    ''' from Dados.cfg. An Empresas query that finds no rows still returns True, but it clears
    ''' sCodLoja and the shared company fields. bVerificaLoja comes back False when no store code
    ''' was found.
    ''' </summary>
    Public Shared Function VerDadosInicial(ByVal wTela As IWin32Window, ByRef strDados As Conexao.Util.Server,
                                       ByRef oConexao As Object, Optional ByVal bCript As Boolean = False, Optional ByVal bVerBanco As Boolean = False,
                                       Optional ByRef sCodLoja As String = "", Optional ByRef bVerificaLoja As Boolean = True,
                                        Optional ByVal bContinua As Boolean = False, Optional ByVal bLimpaLog As Boolean = False,
                                        Optional ByVal eTipo As TipoConexao = TipoConexao.Local, Optional ByVal bMaster As Boolean = False) As Boolean

        Dim dtb As New DataTable
        Dim dtI As New DataTable
        Dim gCmd As New GenericCommand
        Dim gSql As New GenericSql
        Dim bConn As Boolean

        Dim sCaminhoIni As String = String.Empty
        Dim sCaminhoCFGBKP As String = String.Empty
        Dim sPWD As String = String.Empty
        Dim sVerBanco As String = String.Empty
        Dim sVerBancoData As String = String.Empty

        Dim sLojaMultiloja As String = String.Empty
        Dim sCampoVerBanco As String = String.Empty
        Dim sCampoVerBancoData As String = String.Empty
        Dim sTela As String = String.Empty
        Dim sPingServidor As String = String.Empty
        Dim sCaminhoBkpIni As String = String.Empty
        Try
            VerDadosInicial = False
            sLojaMultiloja = "N"

            ' Both file paths use CurDir(), so they follow the process working directory.
            sCaminhoIni = CurDir()
            Auxiliares.Publicas.objAUX.AjeitaPath(sCaminhoIni, "\")

            sCaminhoIni &= "Dados.cfg"
            ' The backup is written after each successful connection and copied back over
            ' Dados.cfg in the loop below.
            sCaminhoBkpIni = System.IO.Path.Combine(CurDir(), "dadoscfg._bk")

            ' Defaults to S. The value stored in online.ini under PING/Verifica sets the last
            ' argument of every GenericConnect below, which is true only for S in any case.
            sPingServidor = "S"
            Auxiliares.Publicas.objINI.VarIni("PING", "Verifica", sPingServidor, CurDir() & "\online.ini", "RW")


            ' With bVerificaLoja the caller's store code is discarded, and the code is then taken
            ' only from Dados.cfg and the Empresas row.
            If bVerificaLoja Then
                sCodLoja = String.Empty
            End If

            ' oConexao is late-bound, so reading State on Nothing or on a non-connection object
            ' fails, and that counts as closed. An open connection is closed first so
            ' GenericConnect starts fresh.
            Try
                bConn = oConexao.State = ConnectionState.Open
            Catch ex As Exception
                bConn = False
            End Try
            If bConn Then
                gSql.GenericDisconnect(oConexao)
            End If

            VerDadosInicial = False

            ' Nothing becomes empty so the emptiness and Trim tests below never see Nothing.
            If strDados.sIP Is Nothing Then strDados.sIP = String.Empty
            If strDados.sBD Is Nothing Then strDados.sBD = String.Empty
            If strDados.sPWD Is Nothing Then strDados.sPWD = String.Empty
            If strDados.sUser Is Nothing Then strDados.sUser = String.Empty
            If strDados.sPWDMaster Is Nothing Then strDados.sPWDMaster = String.Empty
            If strDados.sUserMaster Is Nothing Then strDados.sUserMaster = String.Empty
            ' With bCript False the default port goes through objAUX.Cript here and again in the
            ' conversion pass inside the loop, so it is converted twice. With bCript True it stays
            ' as given.
            If bCript = False Then
                If strDados.sPorta Is Nothing OrElse strDados.sPorta = String.Empty Then strDados.sPorta = objAUX.Cript("1433", "X"c)
            Else
                If strDados.sPorta Is Nothing OrElse strDados.sPorta = String.Empty Then strDados.sPorta = "1433"
            End If

            ' A zero timer or connection timer counts as unset and becomes 30.
            If strDados.iTimer = 0 Then strDados.iTimer = 30
            If strDados.iTimerConexao = 0 Then strDados.iTimerConexao = 30
            ' The loop makes at most two passes. The second runs only after the backup was copied
            ' over Dados.cfg, so a missing or incomplete file gets one restore attempt.
            For ix As Integer = 1 To 2

                objAUX.Debug(" 1º fase " & vbNewLine &
                        " ip=" & strDados.sIP & " bd= " & strDados.sBD & " porta= " & strDados.sPorta & " usuario= " & strDados.sUser, "P", False)

                ' Settings are read only when all four connection fields are empty, so values the
                ' caller supplies win. On the second pass the restored file is reread only if all
                ' four are still empty at that point.
                If strDados.sIP = String.Empty AndAlso strDados.sBD = String.Empty AndAlso strDados.sPWD = String.Empty AndAlso strDados.sUser = String.Empty Then
                    ' Local reads the IXROVEL section. Every other TipoConexao reads the Online
                    ' section of the same file.
                    Select Case eTipo
                        Case TipoConexao.Local
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "IP", strDados.sIP, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "Senha", strDados.sPWD, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "User", strDados.sUser, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "SenhaMaster", strDados.sPWDMaster, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "UserMaster", strDados.sUserMaster, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "Banco", strDados.sBD, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "Porta", strDados.sPorta, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "Time-Out", strDados.iTimer, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("IXROVEL", "TimeConexao", strDados.iTimerConexao, sCaminhoIni, "RW")
                        Case Else
                            Auxiliares.Publicas.objINI.VarIni("Online", "IP", strDados.sIP, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "Senha", strDados.sPWD, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "User", strDados.sUser, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "SenhaMaster", strDados.sPWDMaster, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "UserMaster", strDados.sUserMaster, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "Banco", strDados.sBD, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "Porta", strDados.sPorta, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "Time-Out", strDados.iTimer, sCaminhoIni, "RW")
                            Auxiliares.Publicas.objINI.VarIni("Online", "TimeConexao", strDados.iTimerConexao, sCaminhoIni, "RW")
                    End Select
                    ' Values just read are in the form the file holds, so the conversion pass
                    ' below must run on them.
                    bCript = False


                    objAUX.Debug(" 2º fase " & vbNewLine &
                            " ip=" & strDados.sIP & " bd= " & strDados.sBD & " porta= " & strDados.sPorta & " usuario= " & strDados.sUser, "P", False)

                End If

                ' Runs once per set of values, because bCript then becomes True. A later pass
                ' converts again only after a fresh read. The master fields are converted only
                ' when not Nothing.
                If bCript = False Then
                    strDados.sIP = objAUX.Cript(strDados.sIP, "X"c)
                    strDados.sPorta = objAUX.Cript(strDados.sPorta, "X"c)
                    strDados.sBD = objAUX.Cript(strDados.sBD, "X"c)
                    strDados.sPWD = objAUX.Cript(strDados.sPWD, "X"c)
                    strDados.sUser = objAUX.Cript(strDados.sUser, "X"c)

                    If Not strDados.sPWDMaster Is Nothing Then strDados.sPWDMaster = objAUX.Cript(strDados.sPWDMaster, "X"c)
                    If Not strDados.sUserMaster Is Nothing Then strDados.sUserMaster = objAUX.Cript(strDados.sUserMaster, "X"c)

                    bCript = True
                End If


                ' Stops when Dados.cfg exists with IP and database filled, or when there is no
                ' backup to restore. Otherwise the backup overwrites Dados.cfg, copy errors are
                ' ignored, and the loop reads again.
                If (File.Exists(sCaminhoIni) AndAlso strDados.sIP <> String.Empty AndAlso strDados.sBD <> String.Empty) OrElse Not File.Exists(sCaminhoBkpIni) Then Exit For

                Try
                    File.Copy(sCaminhoBkpIni, sCaminhoIni, True)
                Catch ex As Exception
                End Try

            Next

            ' IP, database, password and user must all be non-blank before a connection is tried.
            ' Otherwise the result is False and every later block, including the backup refresh,
            ' is skipped.
            If Trim(strDados.sIP) <> String.Empty AndAlso
                Trim(strDados.sBD) <> String.Empty AndAlso
                Trim(strDados.sPWD) <> String.Empty AndAlso
                Trim(strDados.sUser) <> String.Empty Then

                objAUX.Debug(" 3º fase " & vbNewLine &
                            " ip=" & strDados.sIP & " bd= " & strDados.sBD & " porta= " & strDados.sPorta & " usuario= " & strDados.sUser, "P", False)


                If strDados.iTimerConexao = 0 Then strDados.iTimerConexao = 30
                ' With bMaster, the master user and password are used only when both are
                ' non-blank. Otherwise the regular pair is used, so a True result does not show
                ' which pair connected.
                If bMaster = False Then
                    VerDadosInicial = gSql.GenericConnect(oConexao, strDados.sIP, strDados.sPorta, strDados.sUser, strDados.sPWD, strDados.sBD, strDados.iTimerConexao, sPingServidor.ToUpper = "S")
                Else
                    If Not strDados.sPWDMaster Is Nothing AndAlso Not strDados.sUserMaster Is Nothing AndAlso
                        Trim(strDados.sPWDMaster) <> String.Empty AndAlso Trim(strDados.sUserMaster) <> String.Empty Then
                        VerDadosInicial = gSql.GenericConnect(oConexao, strDados.sIP, strDados.sPorta, strDados.sUserMaster, strDados.sPWDMaster, strDados.sBD, strDados.iTimerConexao, sPingServidor.ToUpper = "S")
                    Else
                        VerDadosInicial = gSql.GenericConnect(oConexao, strDados.sIP, strDados.sPorta, strDados.sUser, strDados.sPWD, strDados.sBD, strDados.iTimerConexao, sPingServidor.ToUpper = "S")
                    End If
                End If

                ' Publishes the command timeout to the shared Auxiliar._iTimer for later commands.
                Auxiliares.Auxiliar._iTimer = strDados.iTimer

                objAUX.Debug(" 4º fase " & vbNewLine &
                            " ip=" & strDados.sIP & " bd= " & strDados.sBD & " porta= " & strDados.sPorta & " usuario= " & strDados.sUser, "P", False)

            Else

                VerDadosInicial = False

            End If

            If VerDadosInicial Then

                ' Multiloja defaults to N and sets the shared bMultiloja only for a
                ' case-insensitive S. The ByRef store code is passed to Contrato/Loja with mode
                ' "R" rather than "RW".
                Auxiliares.Publicas.objINI.VarIni("Contrato", "Multiloja", sLojaMultiloja, sCaminhoIni, "RW")
                bMultiloja = (sLojaMultiloja.ToUpper = "S")
                Auxiliares.Publicas.objINI.VarIni("Contrato", "Loja", sCodLoja, sCaminhoIni, "R")

                System.Windows.Forms.Application.DoEvents()

                ' The database check is guarded by a flag in section Verbco of the online
                ' settings. A stored S skips the check, and so does a failure to read the flag.
                If bVerBanco AndAlso VerDadosInicial Then
                    sVerBancoData = String.Empty
                    sVerBanco = "N"

                    ' Local uses the fields MaqLocal and DataLocal, and other types use Maq and
                    ' Data.
                    If eTipo = TipoConexao.Local Then
                        sCampoVerBanco = "MaqLocal"
                        sCampoVerBancoData = "DataLocal"
                    Else
                        sCampoVerBanco = "Maq"
                        sCampoVerBancoData = "Data"
                    End If

                    ' Emptiness is tested on the local sCodLoja parameter, which shadows the
                    ' shared field. The reads and writes name ProPublicas.sCodLoja explicitly, so
                    ' they go to the shared store code.
                    If Not sCodLoja = String.Empty Then
                        Try
                            Configuracao(wTela, "Verbco", sCampoVerBanco, sVerBanco, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "R")
                            Configuracao(wTela, "Verbco", sCampoVerBancoData, sVerBancoData, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "R")
                        Catch ex As Exception
                            sVerBanco = "S"
                        End Try
                    End If

                    ' The flag is written as S before the check and as N after it. If the check
                    ' fails, N is written back and the error is rethrown wrapped, with LOJA in the
                    ' message when a store code exists.
                    If Not sVerBanco = "S" Then
                        If Not sCodLoja = String.Empty Then
                            sVerBanco = "S"
                            Configuracao(wTela, "Verbco", sCampoVerBanco, sVerBanco, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "W")
                        End If
                        sVerBanco = "N"
                        Try
                            ' When VerificaBanco returns True, sVerBancoData is replaced with a
                            ' fixed value, which is then stored for the stores.
                            If Conexao.Util.VerificaBanco(wTela, Nothing, eTipo, False, sCodLoja, sVerBanco, sVerBancoData) Then _
                            sVerBancoData = "01/04/2024"
                        Catch ex As Exception
                            If Not sCodLoja = String.Empty Then
                                sVerBanco = "N"
                                Configuracao(wTela, "Verbco", sCampoVerBanco, sVerBanco, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "W")
                                Throw New Exception("VerDadosInicial (util) LOJA" & vbCrLf & ex.Message)
                            Else
                                Throw New Exception("VerDadosInicial (util)" & vbCrLf & ex.Message)
                            End If
                        End Try
                        ' Every other store that Empresas lists with an empty filter gets the same
                        ' N flag and data, with errors ignored, and then the current store does.
                        ' When VerBancos() is True, the opposite pair of fields is written too,
                        ' and the field names are restored afterwards.
                        If Not sCodLoja = String.Empty Then
                            sVerBanco = "N"
                            Try
                                gCmd.Connection = oConexao
                                gCmd.CommandText = StringConexao.Empresas(String.Empty)
                                dtLoja = New DataTable

                                If gSql.GenericReadSql(dtLoja, gCmd, "Loja", Nothing, True) AndAlso dtLoja.Rows.Count > 0 Then

                                    For ix As Integer = 0 To dtLoja.Rows.Count - 1
                                        With dtLoja.Rows(ix)
                                            If Not .Item("COD_LOJA").ToString = ProPublicas.sCodLoja Then
                                                Configuracao(wTela, "Verbco", sCampoVerBanco, sVerBanco, ConfiguracaoEnum.Online, String.Empty, .Item("COD_LOJA").ToString, TipoConexao.Online, "W")
                                                Configuracao(wTela, "Verbco", sCampoVerBancoData, sVerBancoData, ConfiguracaoEnum.Online, String.Empty, .Item("COD_LOJA").ToString, TipoConexao.Online, "W")
                                            End If
                                        End With
                                    Next
                                End If
                            Catch ex As Exception
                            End Try

                            Configuracao(wTela, "Verbco", sCampoVerBanco, sVerBanco, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "W")
                            Configuracao(wTela, "Verbco", sCampoVerBancoData, sVerBancoData, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "W")
                            If VerBancos() Then
                                If eTipo = TipoConexao.Local Then
                                    sCampoVerBanco = "Maq"
                                    sCampoVerBancoData = "Data"
                                Else
                                    sCampoVerBanco = "MaqLocal"
                                    sCampoVerBancoData = "DataLocal"
                                End If
                                Configuracao(wTela, "Verbco", sCampoVerBanco, sVerBanco, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "W")
                                Configuracao(wTela, "Verbco", sCampoVerBancoData, sVerBancoData, ConfiguracaoEnum.Online, String.Empty, ProPublicas.sCodLoja, TipoConexao.Online, "W")

                                If eTipo = TipoConexao.Local Then
                                    sCampoVerBanco = "MaqLocal"
                                    sCampoVerBancoData = "DataLocal"
                                Else
                                    sCampoVerBanco = "Maq"
                                    sCampoVerBancoData = "Data"
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            System.Windows.Forms.Application.DoEvents()
            ' An empty store code turns the result to False and sets the ByRef bVerificaLoja to
            ' False, which tells the caller the store was the reason.
            If VerDadosInicial AndAlso bVerificaLoja Then
                If Trim(sCodLoja) = String.Empty Then
                    VerDadosInicial = False
                    bVerificaLoja = False
                Else
                    gCmd.Connection = oConexao
                    gCmd.CommandText = StringConexao.Empresas(sCodLoja)
                    dtb = New DataTable
                    Try
                        ' Only a row carrying IDE_CASAS_QUANTIDADE fills the shared company state.
                        ' A row without that column throws, and the message is wrapped by the
                        ' handler below and again by the outer one.
                        If gSql.GenericReadSql(dtb, gCmd, "Empresa", Nothing, True) AndAlso dtb.Rows.Count > 0 Then
                            Auxiliares.Publicas.drEmpresa = Nothing
                            If dtb.Columns.IndexOf("IDE_CASAS_QUANTIDADE") >= 0 Then
                                Auxiliares.Publicas.drEmpresa = dtb.Rows(0)
                                iCasasQtd = Auxiliares.Publicas.drEmpresa.Item("IDE_CASAS_QUANTIDADE")
                                iCasasVlr = Auxiliares.Publicas.drEmpresa.Item("IDE_CASAS_VALOR")
                                sCodLoja = Auxiliares.Publicas.drEmpresa.Item("COD_LOJA")

                                ' _bPaf is only ever set True here, when the company UF appears in
                                ' objAUX.lsPAF. A UF that does not match leaves the earlier value.
                                If Not Auxiliares.Publicas.drEmpresa.Item("UF").ToString = String.Empty Then
                                    For ix As Integer = 0 To objAUX.lsPAF.Count - 1
                                        If Auxiliares.Publicas.drEmpresa.Item("UF").ToString = objAUX.lsPAF(ix).ToString Then
                                            _bPaf = True
                                            Exit For
                                        End If
                                    Next
                                End If

                                ' LimpaLogSql receives the store code just taken from the company
                                ' row.
                                If bLimpaLog Then LimpaLogSql(Nothing, eTipo, False, sCodLoja, False)
                            Else
                                Throw New Exception("Conexão de Banco Perdida - Empresa")
                            End If
                        Else
                            Auxiliares.Publicas.drEmpresa = Nothing
                            iCasasQtd = 0
                            iCasasVlr = 0
                            sCodLoja = String.Empty
                        End If
                    Catch ex As System.Data.SqlClient.SqlException
                        ' Only SQL error number 207 with bContinua asks the user, and Yes lets the
                        ' function return True. Any other answer or error rethrows the
                        ' SqlException.
                        If bContinua AndAlso ex.Number = 207 Then
                            If MessageBox.Show(ex.Message & vbCrLf & "Deseja Continuar Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                            Else
                                Throw ex
                            End If
                        Else
                            Throw ex
                        End If
                    Catch ex As Exception
                        Throw New Exception("Erro VerificaDados - Empresa" & vbCrLf & ex.Message)
                    End Try
                End If
            Else
                If VerDadosInicial AndAlso Not bVerificaLoja Then
                    VerDadosInicial = True
                End If
            End If

            ' The backup is refreshed only after a successful call, so the file the loop restores
            ' is the last one that connected.
            If VerDadosInicial AndAlso
                File.Exists(sCaminhoIni) Then
                Try
                    File.Copy(sCaminhoIni, sCaminhoBkpIni, True)
                Catch ex As Exception
                End Try
            End If
        Catch ex1 As System.Threading.ThreadAbortException
            ' Thread aborts and SqlExceptions pass through unwrapped, so callers can still catch
            ' them by type. Everything else is wrapped with Local or Online, plus Sem Conexão when
            ' oConexao is Nothing.
            Throw ex1
        Catch ex2 As System.Data.SqlClient.SqlException
            Throw ex2
        Catch ex As Exception
            If eTipo = TipoConexao.Local Then
                sTela = "(Local)"
            Else
                sTela = "(Online)"
            End If
            If Not oConexao Is Nothing Then
                Throw New Exception("VerDadosInicial" & sTela & vbCrLf & ex.Message)
            Else
                Throw New Exception("VerDadosInicial (Sem Conexão)" & sTela & vbCrLf & ex.Message)

            End If
        End Try
    End Function

#End Region

    ''' <summary>
    ''' oConexao must already be open, since this function does not connect. dtProd and dtVda are
    ''' always replaced with new tables, and the result is True only when at least one item row
    ''' comes back.
    ''' </summary>
    Public Shared Function VerificaItensTitulo(ByVal oConexao As Object, ByVal sNroTit As String, ByVal sCodRel As String, ByVal sDtaTit As String,
                                               ByRef dtProd As DataTable, ByRef dtVda As DataTable) As Boolean
        Dim dtD As New DataTable
        Dim sAux As String = String.Empty
        Dim cmdSql As New GenericCommand
        Dim oD As New Auxiliares.Data
        Dim gSql As New GenericSql
        Dim dsIt As New DataSet
        Try
            VerificaItensTitulo = False

            dtProd = New DataTable
            dtVda = New DataTable


            cmdSql.Connection = oConexao
            cmdSql.CommandText = StringConexao.Collate()
            ' The server's collation name is passed into the sales query. When none is read, a
            ' fixed collation name is used instead.
            If gSql.GenericReadSql(dtD, cmdSql, "Collate", Nothing, True) AndAlso dtD.Rows.Count > 0 Then
                sAux = dtD.Rows(0).Item("COLLATION_NAME").ToString
            Else
                sAux = "SQL_Latin1_General_CP850_CI_AI"
            End If

            'Itens Venda 
            cmdSql.CommandText = StringConexao.VdaTit(sNroTit, sCodRel, sDtaTit, sCodLoja, sAux)
            ' The sales query uses the shared sCodLoja rather than a parameter, so it must be set
            ' first. Every row of every returned table is taken.
            If gSql.GenericReadSql(dsIt, cmdSql, "VdaTit", Nothing, True) AndAlso dsIt.Tables.Count > 0 Then
                ' CommandText is cleared and reused to build the OR list of per-sale conditions
                ' before it becomes the item query.
                cmdSql.CommandText = String.Empty
                For ix As Integer = 0 To dsIt.Tables.Count - 1
                    For iy As Integer = 0 To dsIt.Tables(ix).Rows.Count - 1
                        With dsIt.Tables(ix).Rows(iy)
                            ' Columns are created once, typed after the first row's values, so
                            ' later rows must convert to those types.
                            If dtVda.Columns.Count = 0 Then
                                dtVda.Columns.Add("NRO_VENDA", .Item("NRO_VENDA").GetType)
                                dtVda.Columns.Add("COD_LOJA", .Item("COD_LOJA").GetType)
                                dtVda.Columns.Add("PER_FATURA", .Item("PER_FATURA").GetType)
                                dtVda.Columns.Add("DTA_HRA_VENDA", .Item("DTA_HRA_VENDA").GetType)
                                dtVda.Columns.Add("STS_DEVOLUCAO", .Item("STS_DEVOLUCAO").GetType)
                            End If
                            dtVda.Rows.Add(.Item("NRO_VENDA").ToString, .Item("COD_LOJA").ToString, .Item("PER_FATURA"), .Item("DTA_HRA_VENDA"), .Item("STS_DEVOLUCAO").ToString)
                            If cmdSql.CommandText <> String.Empty Then cmdSql.CommandText &= " OR "
                            ' Each sale adds one ItensTitulo "A" clause built from its number, its
                            ' date through oD.DToST, and its store. Example: sales 10 and 11 give
                            ' clause10 OR clause11. Below, the "B" part is prefixed and the list
                            ' is wrapped, giving B(clause10 OR clause11).
                            cmdSql.CommandText &= StringConexao.ItensTitulo("A", .Item("NRO_VENDA").ToString, oD.DToST(CDate(.Item("DTA_HRA_VENDA")), False), .Item("COD_LOJA").ToString)
                        End With
                    Next
                Next
                ' With no sales rows, no item query runs and the result is False with empty
                ' tables.
                If cmdSql.CommandText <> String.Empty Then
                    cmdSql.CommandText = StringConexao.ItensTitulo("B", String.Empty, String.Empty, String.Empty) & "(" & cmdSql.CommandText & ")"
                    If gSql.GenericReadSql(dtProd, cmdSql, "Itens", Nothing, True) AndAlso dtProd.Rows.Count > 0 Then VerificaItensTitulo = True
                End If
            End If
        Catch ex As Exception
            ' Any error, including CDate on a sale date that does not convert, comes back wrapped
            ' in a generic message.
            Throw New Exception("Erro " & vbCrLf & ex.Message)
        End Try
    End Function

End Class
