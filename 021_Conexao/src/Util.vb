' Util holds shared helpers for a desktop program backed by a SQL database, with all SQL run
' through ADOSeven's GenericCommand and GenericSql. Structures carry server, FTP and store
' settings, builder methods give empty DataTables fixed sets of columns, and the remaining methods
' read the server date, log occurrences, generate dependent codes, move text files over FTP and
' check the logged-in session. VerificaBanco is the main path. It fills connection data from INI
' files when none is given and encrypts it. It then connects with master credentials and runs a
' fixed chain of scripts: Limpancm, the initial script, AlterarTabelas to settle a store code, the
' alteration script, the general script, table deletion and table seeding. LoginSistema and
' VerificarUsuarioLogado share the static oUsuarioLogado, so a session that has not timed out can
' skip the login dialog.
Imports ADOSeven
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Net
Imports Auxiliares
Imports Digitalizador
Imports System.Threading

Public Class Util

    ''' <summary>
    ''' Bundles one Server's connection settings with section, multi-store and store strings.
    ''' </summary>
    Public Structure RalraRoBD
        Dim strServer As Server
        Dim sSecao As String
        Dim sMultiLoja As String
        Dim sLoja As String
    End Structure

    ''' <summary>
    ''' Carries FTP input and output. FtpDownLoadTxt and FtpUpLoadTxt take it ByRef, so changes they
    ''' make to its fields, such as sMsg, reach the caller.
    ''' </summary>
    Public Structure DadosFtp
        Dim sHost As String
        Dim sUsuario As String
        Dim sPassword As String
        Dim sPasta As String
        ''' <summary>
        ''' Appended to the remote path in both directions. For downloads it is also appended to the
        ''' local save folder to name the written file.
        ''' </summary>
        Dim sNomeArq As String
        ''' <summary>
        ''' Local path whose whole content FtpUpLoadTxt reads into memory before sending.
        ''' </summary>
        Dim sFile As String
        ''' <summary>
        ''' On upload, a non-empty welcome message replaces any earlier text, while exit and error
        ''' text are appended with &amp;=. Callers that reuse the structure may see older text when
        ''' there is no welcome message.
        ''' </summary>
        Dim sMsg As String
        Dim sPassive As String
    End Structure

    ''' <summary>
    ''' Connection settings consumed by VerificaBanco. By the time GenericConnect is called, sIP,
    ''' sPorta, sBD, sUser and sPWD hold their Cript form.
    ''' </summary>
    Public Structure Server
        Dim sIP As String
        Dim sPWD As String
        Dim sUser As String
        Dim sPWDMaster As String
        Dim sUserMaster As String
        Dim sBD As String
        Dim sPorta As String
        Dim sWeb As String
        ''' <summary>
        ''' Passed as the timeout to GenericConnect. VerificaBanco sets it to 60 when it is zero on
        ''' the INI path.
        ''' </summary>
        Dim iTimer As Integer
        Dim iTimerConexao As Integer
    End Structure

    Public Shared sUser As String
    Public Shared sFuncao As String
    ''' <summary>
    ''' Created when the class loads and shared by every caller. VerificarUsuarioLogado trims its
    ''' fields in place, and LoginSistema copies its Codigo and Senha into the login form.
    ''' </summary>
    Public Shared oUsuarioLogado As New UsuarioLogado

    ''' <summary>
    ''' The parameter is ByRef because a new table replaces whatever the caller held. Columns added
    ''' by name only get the String type, so every value is stored as text.
    ''' </summary>
    Public Shared Sub ConstrucaoClibas(ByRef clibas As DataTable)
        clibas = New DataTable
        clibas.Columns.Add("cd_bco")
        clibas.Columns.Add("cd_cart")
        clibas.Columns.Add("cd_cli")
        clibas.Columns.Add("cd_sqent")
        clibas.Columns.Add("cd_tprc")
        clibas.Columns.Add("cd_trans")
        clibas.Columns.Add("cd_uf")
        clibas.Columns.Add("ds_bair")
        clibas.Columns.Add("ds_compl")
        clibas.Columns.Add("ds_end")
        clibas.Columns.Add("ds_munic")
        clibas.Columns.Add("ds_pais")
        clibas.Columns.Add("ds_razsc")
        clibas.Columns.Add("dt_exc")
        clibas.Columns.Add("gr_blq")
        clibas.Columns.Add("id_hist")
        clibas.Columns.Add("nr_cep")
        clibas.Columns.Add("nr_cgcpf")
        clibas.Columns.Add("nr_doc")
        clibas.Columns.Add("nr_doc2")
        clibas.Columns.Add("nr_fax")
        clibas.Columns.Add("tp_doc")
        clibas.Columns.Add("tp_doc2")
        clibas.Columns.Add("hr_stamp")
        clibas.Columns.Add("st_reg")
    End Sub

    ''' <summary>
    ''' Same pattern as ConstrucaoClibas: the caller's reference is replaced, and every column is a
    ''' String column keyed by its name.
    ''' </summary>
    Public Shared Sub ConstrucaoClidet(ByRef clidet As DataTable)
        clidet = New DataTable
        clidet.Columns.Add("cd_cli")
        clidet.Columns.Add("cd_clirel")
        clidet.Columns.Add("cd_uf")
        clidet.Columns.Add("cd_setor")
        clidet.Columns.Add("cd_vend")
        clidet.Columns.Add("ds_contt")
        clidet.Columns.Add("ds_fanta")
        clidet.Columns.Add("dt_nasc")
        clidet.Columns.Add("dt_venc")
        clidet.Columns.Add("gr_cli")
        clidet.Columns.Add("hr_stamp")
        clidet.Columns.Add("id_dsc")
        clidet.Columns.Add("id_blqm")
        clidet.Columns.Add("id_clipr")
        clidet.Columns.Add("id_corr")
        clidet.Columns.Add("id_limcr")
        clidet.Columns.Add("id_arqsai")
        clidet.Columns.Add("id_arqent")
        clidet.Columns.Add("id_acucli")
        clidet.Columns.Add("id_forca")
        clidet.Columns.Add("id_tkdep")
        clidet.Columns.Add("id_tksim")
        clidet.Columns.Add("id_entr")
        clidet.Columns.Add("nr_cel")
        clidet.Columns.Add("nr_fone")
        clidet.Columns.Add("nr_bkpinf")
        clidet.Columns.Add("nr_carenc")
        clidet.Columns.Add("nr_cgcpf")
        clidet.Columns.Add("pc_dsc")
        clidet.Columns.Add("pc_cms")
        clidet.Columns.Add("pc_acresc")
        clidet.Columns.Add("pc_pgtdp")
        clidet.Columns.Add("pc_encg")
        clidet.Columns.Add("st_reg")
        clidet.Columns.Add("tab_pad")
        clidet.Columns.Add("tp_cli")
        clidet.Columns.Add("tp_pgt")
        clidet.Columns.Add("vl_penpg")
        clidet.Columns.Add("vl_limcr")
        clidet.Columns.Add("vl_entr")
    End Sub

    ''' <summary>
    ''' Unlike the Clibas and Clidet builders, this adds columns to the table it is given, so the
    ''' caller must pass an existing table. Calling it twice on the same table throws because the
    ''' column names repeat.
    ''' </summary>
    Public Shared Sub ConstrucaoEmpbas(ByRef table As DataTable)
        table.Columns.Add("dt_fatat")
        table.Columns.Add("id_cdcli")
        table.Columns.Add("id_cddep")
    End Sub

    ''' <summary>
    ''' Adds to an existing table like ConstrucaoEmpbas, so a null table or a second call on the
    ''' same table fails.
    ''' </summary>
    Public Shared Sub ConstrucaoDbUser(ByRef table As DataTable)
        table.Columns.Add("cd_senha")
        table.Columns.Add("cd_user")
        table.Columns.Add("cd_autori")
        table.Columns.Add("cd_autori2")
        table.Columns.Add("ds_fanta")
        table.Columns.Add("hr_stamp")
        table.Columns.Add("id_logon")
        table.Columns.Add("id_termcx")
        table.Columns.Add("dt_termcx")
        table.Columns.Add("pc_cms")
        table.Columns.Add("st_reg")
        table.Columns.Add("tp_fun")
        table.Columns.Add("cd_mat")
    End Sub

    ''' <summary>
    ''' Merges classification rows that share a description into one code per description, then
    ''' deletes classification and fiscal-operation rows no product uses any more. It only replaces
    ''' CommandText, so it runs on the connection the caller set and sends whatever parameters the
    ''' command already holds; VerificaBanco calls it before adding any.
    ''' </summary>
    Public Shared Sub Limpancm(ByVal oComando As GenericCommand)
        Dim dtTable As New DataTable
        Dim dtNcm As New DataTable
        Dim sClass As String = String.Empty
        Dim iCount As Integer = 0
        Dim drClass() As DataRow
        Dim sql As New ADOSeven.GenericSql

        Try
            ' Lists descriptions that appear on more than one TB_CLASSIFICACAO row. These
            ' duplicates drive every step below.
            oComando.CommandText = "SELECT" & vbCrLf &
                                   "                                     DSC_CLASSIFICACAO" & vbCrLf &
                                   "                                     FROM TB_CLASSIFICACAO" & vbCrLf &
                                   "                                     GROUP BY DSC_CLASSIFICACAO" & vbCrLf &
                                   "                                     HAVING COUNT(*) > 1"

            ' When there are no duplicate descriptions, or the read fails, nothing is changed,
            ' including the final deletes.
            If sql.GenericReadSql(dtTable, oComando, "NCM", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then
                ' Filters the duplicates held in memory. DataTable.Select matches column names
                ' without regard to case, so the lowercase name finds DSC_CLASSIFICACAO.
                drClass = dtTable.Select("dsc_classificacao = '00000000'")
                If drClass IsNot Nothing AndAlso drClass.Length > 0 Then
                    ' Moves every product whose code belongs to a '00000000' description onto 'ZZ'
                    ' before the merge. This leaves those codes with zero products, so the delete
                    ' batch below can remove them; 'ZZ' itself is excluded from the deletes.
                    oComando.CommandText = " UPDATE TB_PRODUTO_BASICO SET " & vbCrLf &
                                          " COD_CLASSIFICACAO = 'ZZ', " & vbCrLf &
                                          " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                                          " WHERE " & vbCrLf &
                                          " COD_CLASSIFICACAO IN (SELECT COD_CLASSIFICACAO " &
                                                                 "FROM TB_CLASSIFICACAO " &
                                                                 " WHERE " &
                                                                 " DSC_CLASSIFICACAO = '00000000' AND " &
                                                                 " COD_CLASSIFICACAO <> 'ZZ')  " & vbCrLf
                    sql.GenericExecSqlNonQuery(oComando, True, False, True, True)
                End If
                ' Second query: every code of each duplicated description, with the number of
                ' products using it.
                oComando.CommandText = " SELECT  " & vbCrLf &
                                       " DSC_CLASSIFICACAO, " & vbCrLf &
                                       " COD_CLASSIFICACAO, " & vbCrLf &
                                       " (select COUNT(*) from TB_PRODUTO_BASICO where cod_classificacao = tb_classificacao.cod_classificacao) AS QTD_NCM " & vbCrLf &
                                       " FROM TB_CLASSIFICACAO " & vbCrLf &
                                       " WHERE " & vbCrLf &
                                       " DSC_CLASSIFICACAO IN ( "
                Dim dr As DataRow
                ' Builds the quoted IN list of duplicated descriptions, closing the parenthesis
                ' after the last row and putting commas between the others.
                For iRow As Integer = 0 To dtTable.Rows.Count - 1
                    dr = dtTable.Rows(iRow)
                    ' Doubling single quotes keeps a description containing an apostrophe a valid
                    ' SQL literal.
                    oComando.CommandText += "'" & dr("DSC_CLASSIFICACAO").ToString.Replace("'", "''") & "'"
                    If iRow = dtTable.Rows.Count - 1 Then
                        oComando.CommandText += ")"
                    Else
                        oComando.CommandText += ","
                    End If
                    dr = Nothing
                Next
                ' Sorting by product count descending within each description puts the most-used
                ' code first, and the loop below keeps that first code.
                oComando.CommandText += " ORDER BY DSC_CLASSIFICACAO asc, " & vbCrLf &
                                       " (select COUNT(*) from TB_PRODUTO_BASICO where cod_classificacao = tb_classificacao.cod_classificacao) desc"

                If sql.GenericReadSql(dtNcm, oComando, "NCM", Nothing, True) AndAlso dtNcm.Rows.Count > 0 Then
                    oComando.CommandText = String.Empty
                    ' Builds one UPDATE per description. For example, description X with codes A
                    ' (10 products), B (3) and C (0) sorted as A, B, C produces UPDATE ... SET
                    ' COD_CLASSIFICACAO = 'A' ... WHERE COD_CLASSIFICACAO IN ('B','C').
                    For iNcm As Integer = 0 To dtNcm.Rows.Count - 1
                        Dim drNcm As DataRow = dtNcm.Rows(iNcm)
                        ' A change of trimmed description starts a new statement. iCount resets so
                        ' the first code listed after it gets no leading comma.
                        If sClass <> drNcm("DSC_CLASSIFICACAO").ToString.Trim Then
                            sClass = drNcm("DSC_CLASSIFICACAO").ToString.Trim
                            iCount = 0
                            ' Closes the IN list of the statement before, which the else branch
                            ' left open.
                            If oComando.CommandText <> String.Empty Then oComando.CommandText += ")" & vbCrLf
                            oComando.CommandText += " UPDATE TB_PRODUTO_BASICO SET " & vbCrLf &
                                                     " COD_CLASSIFICACAO = '" & drNcm("COD_CLASSIFICACAO").ToString.Replace("'", "''") & "', " & vbCrLf &
                                                     " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                                                     " WHERE " & vbCrLf &
                                                     " COD_CLASSIFICACAO IN ("
                        Else
                            ' Rows after the first in the same description go into the IN list of
                            ' codes to replace.
                            If iCount > 0 Then
                                oComando.CommandText += ","
                            End If
                            oComando.CommandText += "'" & drNcm("COD_CLASSIFICACAO").ToString.Replace("'", "''") & "'"
                            iCount += 1
                        End If
                        drNcm = Nothing
                        ' The last row closes the final IN list, because no later description
                        ' change will do it.
                        If iNcm = dtNcm.Rows.Count - 1 Then
                            oComando.CommandText += ")" & vbCrLf
                        End If
                    Next
                    ' All UPDATE statements go to the server as a single batch.
                    If oComando.CommandText <> String.Empty Then
                        sql.GenericExecSqlNonQuery(oComando, True, False, True, True)
                    End If
                    ' Removes fiscal-operation rows whose code no product uses any more, sparing
                    ' 'ZZ'. The classification delete appended next runs in the same batch, after
                    ' it.
                    oComando.CommandText = " DELETE TB_OPERACAO_FISCAL " & vbCrLf &
                                           " WHERE " & vbCrLf &
                                           " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_PRODUTO_BASICO WHERE COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO ) IS NULL AND " & vbCrLf &
                                           " COD_CLASSIFICACAO <> 'ZZ' " & vbCrLf
                    oComando.CommandText += " DELETE TB_CLASSIFICACAO " & vbCrLf &
                                            " WHERE " & vbCrLf &
                                            " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_PRODUTO_BASICO WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO ) IS NULL AND " & vbCrLf &
                                            " COD_CLASSIFICACAO <> 'ZZ' " & vbCrLf
                    sql.GenericExecSqlNonQuery(oComando, True, False, True, True)
                End If
            End If
        Catch ex As Exception
            ' Only the message is carried into the new exception. VerificaBanco catches it and
            ' shows it without stopping its migration.
            Throw New Exception("Erro LimpaNcm" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False unless oFormLogin is a FormLogSql. With no valid session the dialog is shown
    ''' modally, and its own _bF9, _bAcesso and user box decide the result. With a valid session the
    ''' stored credentials are checked silently through VerificaUsuario.
    ''' </summary>
    Public Shared Function LoginSistema(ByRef oFormLogin As Form, ByVal oTela As IWin32Window, ByRef oConexao As Object) As Boolean
        Dim bRet As Boolean = False
        Try
            If oFormLogin IsNot Nothing AndAlso TypeOf oFormLogin Is FormLogSql Then
                ' VerificarUsuarioLogado also returns True when it throws, which sends that case
                ' down the silent path.
                If Not VerificarUsuarioLogado() Then
                    oFormLogin.ShowDialog(oTela)
                Else
                    ' The connection is handed to the form only on the silent path; the dialog
                    ' path relies on whatever the form already holds.
                    CType(oFormLogin, FormLogSql)._oConexao = oConexao
                    CType(oFormLogin, FormLogSql).UsuarioTextBox.Text = oUsuarioLogado.Codigo
                    CType(oFormLogin, FormLogSql).SenhaTextBox.Text = oUsuarioLogado.Senha
                    ' _bF9 is set to the opposite of the check result, so a rejected stored login
                    ' reads the same as a cancelled dialog.
                    If Not CType(oFormLogin, FormLogSql).VerificaUsuario(oTela) Then
                        CType(oFormLogin, FormLogSql)._bF9 = True
                    Else
                        CType(oFormLogin, FormLogSql)._bF9 = False
                    End If
                End If
                ' Success needs all of: not cancelled (_bF9 False), access granted (_bAcesso
                ' True), and a non-empty user code in the form.
                bRet = (Not CType(oFormLogin, FormLogSql)._bF9 AndAlso CType(oFormLogin, FormLogSql)._bAcesso) AndAlso CType(oFormLogin, FormLogSql).UsuarioTextBox.Text <> String.Empty
            End If
        Catch ex As Exception
            Throw New Exception("LoginSistema: " & vbCrLf & ex.Message)
        End Try
        Return bRet
    End Function


#Region " Conexao "

    ''' <summary>
    ''' Reads the server's date through ComandoConexao.DataComando on the shared GenericConnection.
    ''' It falls back to the local Date.Now when the read fails, returns no rows, or throws.
    ''' </summary>
    Public Shared Function PegaData() As Date

        Dim sql As New GenericCommand
        Dim sqlads As New ADOSeven.GenericSql
        Dim dtTable As New DataTable

        Try

            ' Uses the process-wide GenericConnection. The overload below accepts another one.
            sql.Connection = GenericCommand.GenericConnection
            sql.CommandText = ComandoConexao.DataComando()

            ' The empty ThreadAbortException handler keeps thread aborts out of the Date.Now
            ' fallback. The runtime raises that exception again when the handler ends.
            If sqlads.GenericReadSql(dtTable, sql, "Data", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then
                ' If the value in column DATA cannot convert to a Date, CDate throws and the
                ' general handler returns Date.Now.
                Return CDate(dtTable.Rows(0).Item("DATA"))
            Else : Return Date.Now
            End If

        Catch exThread As System.Threading.ThreadAbortException
        Catch ex As Exception

            Return Date.Now
        End Try


    End Function

    ''' <summary>
    ''' Same as PegaData() except that a non-null oConexao is used instead of the shared connection.
    ''' </summary>
    Public Shared Function PegaData(ByVal oConexao As Object) As Date

        Dim sql As New GenericCommand
        Dim sqlads As New ADOSeven.GenericSql
        Dim dtTable As New DataTable

        Try

            If oConexao Is Nothing Then
                sql.Connection = GenericCommand.GenericConnection
            Else
                sql.Connection = oConexao
            End If
            sql.CommandText = ComandoConexao.DataComando()

            If sqlads.GenericReadSql(dtTable, sql, "Data", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then
                Return CDate(dtTable.Rows(0).Item("DATA"))
            Else : Return Date.Now
            End If

        Catch exThread As System.Threading.ThreadAbortException
        Catch ex As Exception

            Return Date.Now
        End Try


    End Function

#End Region
    Public Function RetornParametros(ByVal oSqlcmd As GenericCommand) As String
        Dim sSql As String = String.Empty
        Dim k As Integer = 0
        Try
            With oSqlcmd
                For k = 0 To .Parameters.Count - 1
                    ' The value is concatenated as a string, so a null parameter value shows as
                    ' empty quotes or causes the exception that returns String.Empty.
                    sSql += "   " & .Parameters.ItemName(k) & " =    '" & .Parameters(k) & "'" & vbCrLf
                Next
            End With
            Return sSql
        Catch ex As Exception
            ' Any formatting error is swallowed, and the caller gets an empty text rather than an
            ' exception.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Downloads one remote file as text and saves it as sSalvar plus sNomeArq. It returns True
    ''' only when the downloaded text is not empty; errors are shown in a message box and return
    ''' False.
    ''' </summary>
    Public Function FtpDownLoadTxt(ByRef strFtp As DadosFtp, ByRef sSalvar As String) As Boolean

        Dim bRet As Boolean
        Dim sSite As String = New String(CType(String.Empty, Char()))
        Dim sCaminho As String = New String(CType(String.Empty, Char()))

        Try
            bRet = False
            ' The local folder is passed through AjeitaPath with a backslash, and the host and
            ' folder with a slash. The pieces are then joined with no separator of their own.
            Publicas.objAUX.AjeitaPath(sSalvar, "\")

            ' Empty host, folder or file name are simply left out of the URL.
            If strFtp.sHost <> String.Empty Then
                Publicas.objAUX.AjeitaPath(strFtp.sHost, "/")
                sCaminho = strFtp.sHost
            End If

            If strFtp.sPasta <> String.Empty Then
                Publicas.objAUX.AjeitaPath(strFtp.sPasta, "/")
                sCaminho = sCaminho & strFtp.sPasta
            End If

            If strFtp.sNomeArq <> String.Empty Then
                sCaminho = sCaminho & strFtp.sNomeArq
            End If

            If sCaminho.IndexOf("ftp://") < 0 Then
                sCaminho = "ftp://" & sCaminho
            End If

            ' The credentials in strFtp are sent as given. The request uses FtpWebRequest defaults
            ' for every setting not set here.
            Dim request As FtpWebRequest = CType(WebRequest.Create(sCaminho), FtpWebRequest)
            request.Method = WebRequestMethods.Ftp.DownloadFile
            request.Credentials = New NetworkCredential(strFtp.sUsuario, strFtp.sPassword)
            Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                Dim responseStream As Stream = response.GetResponseStream()
                ' The whole response is decoded with the system default code page, while
                ' StreamWriter writes UTF-8 by default, so non-ASCII characters are re-encoded on
                ' disk.
                Using reader As New StreamReader(responseStream, Encoding.Default)
                    sSite = reader.ReadToEnd
                End Using
            End Using

            ' Removes any earlier copy before the new file is created.
            If File.Exists(sSalvar & strFtp.sNomeArq) Then File.Delete(sSalvar & strFtp.sNomeArq)

            Dim output As StreamWriter = New StreamWriter(New FileStream(sSalvar & strFtp.sNomeArq, FileMode.Create))
            ' WriteLine appends a line break, so the saved file ends with one more newline than
            ' the remote file.
            output.WriteLine(sSite)
            If output IsNot Nothing Then output.Close()

            ' An empty remote file still produces a local file (just a newline) but returns False.
            bRet = (sSite <> String.Empty)
        Catch ex As Exception
            bRet = False
            ' Errors are shown to the user here instead of being thrown, so callers only see
            ' False.
            MessageBox.Show(ex.Message, "Erro FtpDownLoadTxt", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        Return bRet

    End Function

    Public Function FtpUpLoadTxt(ByRef strFtp As DadosFtp) As Boolean

        Dim bRet As Boolean
        ' The request and the file read happen before the Try, so a malformed URL or an unreadable
        ' sFile throws to the caller instead of going into sMsg.
        Dim request As FtpWebRequest = CType(WebRequest.Create(strFtp.sHost & strFtp.sPasta & strFtp.sNomeArq), FtpWebRequest)
        ' The whole file is loaded into memory before the transfer starts.
        Dim barray() As Byte = File.ReadAllBytes(strFtp.sFile)
        Dim response As FtpWebResponse = Nothing

        Try

            request.Credentials = New NetworkCredential(strFtp.sUsuario, strFtp.sPassword)

            request.Method = WebRequestMethods.Ftp.UploadFile
            ' The FTP control connection closes after this request instead of staying pooled.
            request.KeepAlive = False
            ' Binary mode sends the bytes unchanged, with no line-ending translation.
            request.UseBinary = True

            ' The upload completes when the request stream is closed. The Finally makes sure that
            ' happens before GetResponse asks for the server's final status.
            Dim sizeStream As Stream = request.GetRequestStream()
            Try
                sizeStream.Write(barray, 0, barray.Length)
            Finally
                sizeStream.Close()
                sizeStream.Dispose()
            End Try

            ' GetResponse throws on an FTP error status, and the message then lands in sMsg
            ' through the catch.
            response = CType(request.GetResponse(), FtpWebResponse)
            If response IsNot Nothing Then
                ' The welcome text overwrites sMsg, and the exit text is appended after it.
                If response.WelcomeMessage <> String.Empty Then
                    strFtp.sMsg = "Entrada = > " & vbCrLf & response.WelcomeMessage
                End If
                If response.ExitMessage <> String.Empty Then
                    strFtp.sMsg &= "Saida = > " & vbCrLf & response.ExitMessage
                End If
            End If

            ' Reached only when writing and GetResponse both succeeded.
            bRet = True

        Catch ex As Exception
            ' The error is appended to sMsg and bRet stays False.
            strFtp.sMsg &= " ERRO = > " & vbCrLf & ex.Message
        Finally
            ' Closing the response releases the data connection whether or not the upload
            ' succeeded.
            If response IsNot Nothing Then response.Close()
        End Try

        Return bRet
    End Function


    ' esta funçao gera uma matricula e verifica na tabela se a matricula já foi usada.
    Public Sub geracodigodep(ByRef codigo As String, ByVal cliente As String)
        ' The loop runs until an accepted code is found; codigo is written only then. aux2 counts
        ' attempts and sets how many digits the candidate takes.
        Dim ok As Boolean = True

        Dim aux2 As Integer = 0
        Dim dtTable As New DataTable
        Dim sql As New GenericCommand
        Dim sqlads As New ADOSeven.GenericSql
        Dim strsql As String = New String(CType(String.Empty, Char()))
        Dim sRnd As String = New String(CType(String.Empty, Char()))

        ' Each attempt draws a fresh Rnd value, converts it to text and, while aux2 is below the
        ' text length minus 3, keeps aux2 characters starting after the first two. For example, on
        ' the 3rd attempt "0.533424" (length 8) gives "533".
        While ok = True
            aux2 = aux2 + 1
            ' The Single from Rnd is converted implicitly to its text form, which begins with "0"
            ' and the culture's decimal separator; Substring starting at 2 skips both.
            sRnd = Rnd()


            ' Both branches cut the same way. When aux2 reaches the length minus 3, the full text,
            ' separator included, is used as the code.
            If sRnd.Length >= 9 AndAlso aux2 < (sRnd.Length - 3) Then
                sRnd = sRnd.Substring(2, aux2)
            ElseIf sRnd.Length < 9 AndAlso aux2 < (sRnd.Length - 3) Then
                sRnd = sRnd.Substring(2, aux2)
            End If

            ' The candidate is checked only against dependents of the same client, so the same
            ' code can exist under different clients.
            strsql = "select cod_cliente, cod_consumidor, nome_consumidor from tb_consumidor_sec where cod_dependente = @coddep and cod_cliente = @codcli"

            dtTable = Nothing

            sql.Connection = GenericCommand.GenericConnection
            sql.CommandText = strsql
            With sql.Parameters
                .Clear()
                .AddWithValue("@coddep", sRnd)
                .AddWithValue("@codcli", Trim(cliente))
            End With
            sqlads.GenericReadSql(dtTable, sql, "Dependente", Nothing, True)

            ' "0" is rejected along with codes already in use, so the loop goes on with one more
            ' digit.
            If dtTable.Rows.Count > 0 Or Trim(sRnd) = "0" Then
                ok = True
            Else
                ok = False
                ' The accepted candidate goes back to the caller through the ByRef codigo.
                codigo = sRnd
            End If
        End While
    End Sub

    ' *******************************************************************************************
    ' ROTINA    : RETORNADATA COM Parametros
    ' *******************************************************************************************
    Public Sub subdata(ByVal relatorio As Integer, ByRef data As String)
        ' Treats relatorio as days in 30-day months and turns it into a date before today, in
        ' year-month-day form with two-digit month and day. For example, 400 with today in month
        ' 8, day 20 gives dia 10 and 13 months, so 1 year and 1 month back: year minus 1, month
        ' 07, day 10.
        Dim dia As Integer = 0, ano As Integer = 0, mes As Integer = 0

        Try
            dia = relatorio Mod 30     'pega o resto da divisao e separa os dias
            data = (relatorio - dia) / 30   'quantos meses tem
            ' data holds the month count as text. The numeric comparisons convert it implicitly,
            ' so 13 compares as a number.
            If data > 12 Then
                ' More than 12 months splits into whole years back (ano) and the months left over
                ' (mes).
                mes = data Mod 12
                ano = (Val(data) - mes) / 12
                ano = Val(Date.Now.Year) - ano
                ' If the current month is past the leftover months, the year stays ano and the
                ' month is the difference. Otherwise the else branch below borrows one more year.
                If Val(Date.Now.Month) > mes Then
                    mes = Val(Date.Now.Month) - mes
                    ' The day rule repeated in every branch: a day count below today's day
                    ' subtracts, a count above gives 30 minus the count plus today, and an equal
                    ' count gives 30. The month is not changed by this rule.
                    If dia < Val(Date.Now.Day) Then
                        dia = Val(Date.Now.Day) - dia
                    ElseIf dia > Val(Date.Now.Day) Then
                        ' For example, today day 10 and dia 15 gives 30 - 15 + 10 = 25.
                        dia = (30 - dia) + Val(Date.Now.Day)

                    ElseIf dia = Val(Date.Now.Day) Then
                        ' An exact match gives 30 instead of 0, so the day is never zero.
                        dia = 30
                    End If
                ElseIf Val(Date.Now.Month) <= mes Then
                    ' A leftover month count at or beyond the current month moves one more year
                    ' back and wraps the month. With the current month 3 and mes 5, the month
                    ' becomes 12 - 5 + 3 = 10.
                    ano = ano - 1
                    mes = (12 - mes) + Val(Date.Now.Month)
                    If dia < Val(Date.Now.Day) Then
                        dia = Val(Date.Now.Day) - dia
                    ElseIf dia > Val(Date.Now.Day) Then
                        dia = (30 - dia) + Val(Date.Now.Day)
                    ElseIf dia = Val(Date.Now.Day) Then
                        dia = 30
                    End If
                End If
            ElseIf data < Val(Date.Now.Month) Then
                ' Fewer months than the current month stays in this year. For example, 65 days
                ' with today in month 3, day 5 gives 2 months, so month 1, and dia 5 equals
                ' today's day, so the day is 30.
                ano = Val(Date.Now.Year)
                mes = Val(Date.Now.Month) - data
                If dia < Val(Date.Now.Day) Then
                    dia = Val(Date.Now.Day) - dia
                ElseIf dia > Val(Date.Now.Day) Then
                    dia = (30 - dia) + Val(Date.Now.Day)
                ElseIf dia = Val(Date.Now.Day) Then
                    dia = 30
                End If

            ElseIf data > Val(Date.Now.Month) Then


                ' Between the current month and 12 months wraps into last year: month = 12 minus
                ' the months plus the current month.
                ano = Val(Date.Now.Year) - 1

                mes = 12 - data + Val(Date.Now.Month)

                If dia < Val(Date.Now.Day) Then
                    dia = Val(Date.Now.Day) - dia
                ElseIf dia > Val(Date.Now.Day) Then
                    dia = (30 - dia) + Val(Date.Now.Day)
                ElseIf dia = Val(Date.Now.Day) Then
                    dia = 30
                End If

            ElseIf data = Val(Date.Now.Month) Then

                ' Exactly the current month's count lands on month 12 of last year.
                ano = Val(Date.Now.Year) - 1
                mes = 12

                If dia < Val(Date.Now.Day) Then
                    dia = Val(Date.Now.Day) - dia
                ElseIf dia > Val(Date.Now.Day) Then
                    dia = (30 - dia) + Val(Date.Now.Day)
                ElseIf dia = Val(Date.Now.Day) Then
                    dia = 30
                End If

            End If

            ' Only February is clamped (to 28); other months can receive day 30 whatever their
            ' length.
            If mes = 2 AndAlso dia > 28 Then
                dia = 28
            End If

            ' Month and day are zero-padded to two digits each, so the year plus 07 plus 10
            ' becomes e.g. ...0710.
            data = ano
            If mes.ToString.Length < 2 Then
                data = data & "0" & mes

                If dia.ToString.Length < 2 Then
                    data = data & "0" & dia
                Else
                    data = data & dia
                End If
            Else
                If dia.ToString.Length < 2 Then
                    data = data & mes & "0" & dia
                Else
                    data = data & mes & dia
                End If
            End If


        Catch ex As Exception
            ' Errors are rethrown unchanged to the caller.
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Makes sure a store code exists before the table scripts run, and inserts a placeholder
    ''' tb_empresas row when that store is missing. A given code is only checked. An empty code,
    ''' when bExisteTabelas is True, leads to a store list, a contract prompt and a confirmation,
    ''' and the chosen code is saved to dados.cfg. The code goes back through the ByRef sCodLoja,
    ''' and the result is True only when it ends non-empty.
    ''' </summary>
    Private Shared Function AlterarTabelas(ByVal wTela As IWin32Window, ByRef sCodLoja As String, ByVal bExisteTabelas As Boolean, ByVal oCommand As GenericCommand) As Boolean

        Dim bResult As Boolean = False
        Dim oSql As ADOSeven.GenericSql
        Dim FormSel As FormSelecionar
        Dim oFormContrato As FormContrato
        Dim dtLoja As DataTable
        Dim HashLoja As Hashtable
        Dim sInsert As String = ""
        Dim drLoja As DataRow

        Try
            ' Concatenating with "" turns Nothing into an empty string before the Trim.
            sCodLoja = "" & sCodLoja
            sCodLoja = sCodLoja.ToString.Trim

            ' A code passed in skips all prompting; only the empty case is interactive.
            bResult = (sCodLoja <> String.Empty)

            If bResult Then

                oSql = New ADOSeven.GenericSql
                dtLoja = New DataTable

                ' Checks whether the given code already has a row. A failed read is treated like a
                ' missing row and marks the store for insertion.
                oCommand.CommandText = " select " & vbCrLf & _
                           "       isnull(cod_loja, '') as cod_loja, " & vbCrLf & _
                           "       isnull(dsc_loja, '') as dsc_loja " & vbCrLf & _
                           "    from " & vbCrLf & _
                           "       tb_empresas" & vbCrLf & _
                           "    where " & vbCrLf & _
                           "       cod_loja = " & Publicas.objSTR.QuotedStr(sCodLoja, True) & vbCrLf & _
                           " " & vbCrLf

                If Not oSql.GenericReadSql(dtLoja, oCommand, "Empresas", Nothing, True) OrElse dtLoja.Rows.Count < 1 Then
                    sInsert = "INSERIR"
                End If

            End If

            ' With an empty code and bExisteTabelas False, nothing is asked and the Finally
            ' returns False.
            If Not bResult Then

                ' The user is told the code is missing, then offered the existing stores.
                If bExisteTabelas Then
                    MessageBox.Show(wTela, _
                                    "Código da Loja não Configurado !" & vbCrLf & _
                                    "Para Atualização das Tabelas é Necessário Informar o Código da Loja.", _
                                    "Atenção")
                    oSql = New ADOSeven.GenericSql
                    dtLoja = New DataTable

                    oCommand.CommandText = " select " & vbCrLf & _
                               "       isnull(cod_loja, '') as cod_loja, " & vbCrLf & _
                               "       isnull(dsc_loja, '') as dsc_loja " & vbCrLf & _
                               "    from " & vbCrLf & _
                               "       tb_empresas" & vbCrLf & _
                               ""

                    ' An empty store list or a failed read skips the selection list and goes
                    ' straight to the contract prompt below.
                    If oSql.GenericReadSql(dtLoja, oCommand, "Empresas", Nothing, True) AndAlso dtLoja.Rows.Count > 0 Then
                        ' Hashtable keys must be unique. Add throws on a repeated store code, and
                        ' also on a store coded "0", which collides with the new-store entry.
                        HashLoja = New Hashtable
                        HashLoja.Add("0", "[NOVA LOJA]")
                        For Each drLoja In dtLoja.Rows
                            HashLoja.Add(drLoja.Item("cod_loja").ToString, drLoja.Item("cod_loja").ToString & " - " & drLoja.Item("dsc_loja").ToString)
                        Next
                        FormSel = New FormSelecionar
                        FormSel.Text = "Loja que será Atualizada"
                        FormSel.ListaObject = HashLoja
                        FormSel.ShowDialog(wTela)
                        ' CodigoLista -1 is taken as cancel and aborts with an exception. 0 is the
                        ' new-store entry and leaves the code empty, so the contract prompt
                        ' follows.
                        If FormSel.CodigoLista > -1 Then
                            If FormSel.CodigoLista <> 0 Then
                                ' RetString splits the chosen "code - name" text on " - " and the
                                ' trimmed result becomes the store code.
                                sCodLoja = Publicas.objSTR.RetString(FormSel.DescricaoLista, " - ", 1).Trim
                            End If
                        Else
                            Throw New Exception("Script Abandonado pelo Usuário !")
                        End If
                    End If
                    ' Still empty means a new store: the contract number typed by the user becomes
                    ' the code, and a tb_empresas row will be inserted.
                    If sCodLoja = String.Empty Then
                        oFormContrato = New FormContrato
                        oFormContrato.Text = "Loja a ser Atualizada"
                        oFormContrato.Label1.Text = "Contrato"
                        oFormContrato.ShowDialog(wTela)
                        ' bF9 on the contract form means the user abandoned it, which aborts the
                        ' whole script.
                        If oFormContrato.bF9 Then
                            Throw New Exception("Script Abandonado pelo Usuário !")
                        End If
                        sCodLoja = oFormContrato.ContratoTextBox.Text.Trim
                        sInsert = "INSERIR"
                    End If
                End If

                ' The default button is No; any answer other than Yes clears the code and the
                ' pending insert, which leads to the exception below.
                If sCodLoja <> String.Empty Then
                    If MessageBox.Show(wTela,
                    "Código da Loja Selecionado [" & sCodLoja & "]" & vbCrLf & "Confirma ?",
                    "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
                        sCodLoja = ""
                        sInsert = ""
                    End If
                End If

                ' Reaching here with no code aborts. The catch then clears sCodLoja for the
                ' caller.
                If sCodLoja = String.Empty Then
                    Throw New Exception("Para Atualização das Tabelas é Necessário o Código da Loja, Verifique ! " & vbCrLf & "O Script será Cancelado !")
                End If
                ' Persists the confirmed code to the Contrato section of dados.cfg in the current
                ' directory.
                Publicas.objINI.VarIni("Contrato", "Loja", sCodLoja, System.IO.Path.Combine(CurDir(), "dados.cfg"), "W")
            End If

            ' The placeholder row gets "NOVA LOJA" for every name column and 0 installments. oSql
            ' was created on every path that can set sInsert.
            If sInsert <> String.Empty Then
                sInsert = " insert " & vbCrLf & _
                       "    into " & vbCrLf & _
                       "       tb_empresas " & vbCrLf & _
                       "       ( " & vbCrLf & _
                       "          cod_loja, " & vbCrLf & _
                       "          dsc_loja, " & vbCrLf & _
                       "          dsc_fantasia, " & vbCrLf & _
                       "          dsc_razao_social, " & vbCrLf & _
                       "          qtd_parcelas, " & vbCrLf & _
                       "          dta_ult_alteracao " & vbCrLf & _
                       "       ) " & vbCrLf & _
                       "       values " & vbCrLf & _
                       "       ( " & vbCrLf & _
                       "          " & Publicas.objSTR.QuotedStr(sCodLoja, True) & ", " & vbCrLf & _
                       "          " & Publicas.objSTR.QuotedStr("NOVA LOJA", True) & ", " & vbCrLf & _
                       "          " & Publicas.objSTR.QuotedStr("NOVA LOJA", True) & ", " & vbCrLf & _
                       "          " & Publicas.objSTR.QuotedStr("NOVA LOJA", True) & ", " & vbCrLf & _
                       "          0, " & vbCrLf & _
                       "          getdate() " & vbCrLf & _
                       "       ) " & vbCrLf & _
                       vbCrLf
                oCommand.CommandText = sInsert
                oSql.GenericExecSqlNonQuery(oCommand, True, False, True, True)
            End If

        Catch ex As Exception
            ' Clearing the ByRef code on any failure makes the caller see no store code as well as
            ' the exception.
            sCodLoja = ""
            Throw New Exception("Alterar Tabelas: " & vbCrLf & ex.Message)
        Finally
            ' The result always follows the final code, including after an Exit or an exception.
            bResult = (sCodLoja <> String.Empty)
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Inserts one tb_ocorrencia row with parameterized values and returns the result of
    ''' GenericExecSqlNonQuery. It returns False without error when the connection is not open or
    ''' its state cannot be read; other errors are rethrown with a prefix.
    ''' </summary>
    Public Shared Function Registra_Ocor(ByVal DscOcor As String, ByVal DtaOcor As String, ByVal CodLoja As String, ByVal FlagOcor As String, ByVal CodRelac As String, ByVal sUsuario As String, Optional ByVal oConexao As Object = Nothing) As Boolean
        Dim sql As New GenericCommand
        Dim objUteis As New Auxiliares.Data
        Dim sqlAds As New ADOSeven.GenericSql
        Dim sDtaAtualiz As String = New String(CType(String.Empty, Char()))
        Dim bRet As Boolean

        Try

            bRet = False

            ' A null oConexao means the shared GenericConnection is used.
            If oConexao Is Nothing Then
                sql.Connection = GenericCommand.GenericConnection
            Else
                sql.Connection = oConexao
            End If
            ' The inner Try makes an unreadable state, such as a command with no connection,
            ' behave like a closed one: the method exits with False.
            Try
                If sql.Connection.state <> ConnectionState.Open Then Exit Function
            Catch ex As Exception
                Exit Function
            End Try
            ' The last-change date comes from the parameterless PegaData, which reads the shared
            ' connection even when oConexao was given, or falls back to the local clock.
            sDtaAtualiz = objUteis.DToST(Util.PegaData, False)

            ' Values are sent as parameters, so quotes in the description need no escaping.
            sql.CommandText = "insert into tb_ocorrencia (" & _
                            " dsc_ocorrencia," & _
                            " dta_ocorrencia," & _
                            " cod_loja," & _
                            " cod_tipo_ocorrencia," & _
                            " cod_relacionado," & _
                            " dta_ult_alteracao," & _
                            " cod_usuario) values (" & _
                            " @dscocor," & _
                            " @dtaocor," & _
                            " @codloja," & _
                            " @flag," & _
                            " @codrelac," & _
                            " @dtaultalteracao," & _
                            " @codusuario" & _
                                ") "

            With sql.Parameters
                .Clear()
                .AddWithValue("@dscocor", DscOcor)
                .AddWithValue("@dtaocor", DtaOcor)
                .AddWithValue("@codloja", Trim(CodLoja))
                .AddWithValue("@flag", FlagOcor)
                .AddWithValue("@codrelac", CodRelac)
                .AddWithValue("@dtaultalteracao", sDtaAtualiz)
                .AddWithValue("@codusuario", sUsuario)
            End With

            ' The return value is whatever GenericExecSqlNonQuery reports.
            bRet = sqlAds.GenericExecSqlNonQuery(sql, True, False, True, True)

        Catch ex As Exception
            ' Failures other than an unusable connection surface to the caller with the
            ' "Registra_Ocor" prefix.
            Throw New Exception("Registra_Ocor" & vbCrLf & ex.Message)
        End Try

        Return bRet
    End Function


#Region " Verifica Banco "

    ''' <summary>
    ''' Runs the database update chain when the version data calls for it. It returns True only when
    ''' the general script succeeded and no early exit occurred. With sMaq "S", or a version that
    ''' does not call for the update, it returns False without connecting. Every return path passes
    ''' through the Finally, which closes the master connection and the progress window.
    ''' </summary>
    Public Shared Function VerificaBanco(ByVal wTela As IWin32Window, _
                                          ByVal strDados As Server, _
                                          ByVal eTipo As Auxiliar.TipoConexao, _
                                          ByVal bCript As Boolean, _
                                          ByVal sCodLoja As String, _
                                          ByVal sMaq As String, _
                                          ByVal sVersao As String) As Boolean

        Dim sVerifica As String = New String(CType(String.Empty, Char()))
        Dim sSheet As String = New String(CType(String.Empty, Char()))
        Dim objUteis As New Auxiliares.Data
        Dim sql As New GenericCommand
        Dim sqlAds As New ADOSeven.GenericSql
        Dim ConexaoADO As New SqlConnection
        ' Resolved against the process's current directory, so the working directory decides which
        ' file is read.
        Dim sArquivo As String = System.IO.Path.Combine(CurDir(), "Dados.cfg")
        Dim FormMensagem As New FrmShowAlert
        Dim _Util As New Auxiliar
        Dim dtTable As New DataTable
        Dim dtTableALTERACAO As New DataTable
        Dim bRename As Boolean
        Dim bTirarLixo As Boolean
        Dim bRet As Boolean = False

        Try

            bRet = False
            ' Set when the current company's COD_RAMO is "M" or "T"; it picks the variant of
            ' Alimenta_Tabelas.
            Dim bFim As Boolean = False
            ' True when the table check returns no rows or a count of 5 or less. It selects the
            ' ScriptGeral variant and, when there is no store code, the user seeding step.
            Dim bEstruturaRedux As Boolean = False
            ' With no server data given, all values are reread from online.ini and dados.cfg
            ' (section IXROVEL for ShopDono, ONLINE otherwise). Null fields are blanked first so they
            ' can be passed on as strings.
            If strDados.sBD Is Nothing AndAlso _
                strDados.sIP Is Nothing AndAlso _
                strDados.sPWD Is Nothing AndAlso _
                strDados.sUser Is Nothing Then
                ' Resets every field of the structure to Nothing or 0 before the INI values are
                ' loaded.
                strDados = Nothing
                ' PING/Verifica is read only on this path. Its value "S" later becomes
                ' GenericConnect's last argument; otherwise sVerifica stays empty and that
                ' argument is False.
                Publicas.objINI.VarIni("PING", "Verifica", sVerifica, System.IO.Path.Combine(CurDir(), "online.ini"), "RW")
                sVerifica = sVerifica.ToUpper
                If strDados.sIP Is Nothing Then
                    strDados.sIP = String.Empty
                End If
                If strDados.sBD Is Nothing Then
                    strDados.sBD = String.Empty
                End If
                If strDados.sPWD Is Nothing Then
                    strDados.sPWD = String.Empty
                End If
                If strDados.sUser Is Nothing Then
                    strDados.sUser = String.Empty
                End If
                ' When no port is set, 1433 is used, passed through Cript first when bCript is
                ' False.
                If bCript = False Then
                    If strDados.sPorta Is Nothing Then
                        strDados.sPorta = _Util.Cript("1433", "X"c)
                    End If
                Else
                    If strDados.sPorta Is Nothing Then
                        strDados.sPorta = "1433"
                    End If
                End If
                ' A zero timeout becomes 60 before being read from or written to the INI.
                If strDados.iTimer = 0 Then
                    strDados.iTimer = 60
                End If
                _Util.Debug(" 1º fase Verifica Banco " & vbCrLf & _
                            " ip=" & strDados.sIP & _
                            " bd= " & strDados.sBD & _
                            " porta= " & strDados.sPorta & _
                            " usuario= " & strDados.sUser, "P", False)
                Select Case eTipo
                    Case Auxiliar.TipoConexao.ShopDono
                        sSheet = "IXROVEL"
                    Case Else
                        sSheet = "ONLINE"
                End Select
                Publicas.objINI.VarIni(sSheet, "IP", strDados.sIP, sArquivo, "RW")
                Publicas.objINI.VarIni(sSheet, "SenhaMaster", strDados.sPWD, sArquivo, "RW")
                Publicas.objINI.VarIni(sSheet, "UserMaster", strDados.sUser, sArquivo, "RW")
                Publicas.objINI.VarIni(sSheet, "Banco", strDados.sBD, sArquivo, "RW")
                Publicas.objINI.VarIni(sSheet, "Porta", strDados.sPorta, sArquivo, "RW")
                Publicas.objINI.VarIni(sSheet, "Time-Out", strDados.iTimer, sArquivo, "RW")
                ' Forcing bCript to False makes the block below run every value through Cript,
                ' whatever the caller passed.
                bCript = False
            End If


            ' A caller that supplies some fields but leaves the user or password as Nothing gets
            ' False with no attempt to connect.
            If Not strDados.sUser Is Nothing AndAlso Not strDados.sPWD Is Nothing Then
                ' GenericConnect receives the Cript form of these fields, so plain values are
                ' encrypted here once. Values that arrive with bCript True are used unchanged.
                If bCript = False Then
                    strDados.sIP = _Util.Cript(strDados.sIP, "X"c)
                    strDados.sPorta = _Util.Cript(strDados.sPorta, "X"c)

                    strDados.sBD = _Util.Cript(strDados.sBD, "X"c)

                    strDados.sPWD = _Util.Cript(strDados.sPWD, "X"c)
                    strDados.sUser = _Util.Cript(strDados.sUser, "X"c)
                End If
                _Util.Debug(" 2º fase Verifica Banco " & vbCrLf & _
                            " ip=" & strDados.sIP & _
                            " bd= " & strDados.sBD & _
                            " porta= " & strDados.sPorta & _
                            " usuario= " & strDados.sUser, "P", False)
            Else
                Exit Function
            End If

            ' Decides whether the update chain runs. sMaq "S" never runs it. A version that parses
            ' as a date runs it only when that date is before the fixed cutoff. Any other version
            ' runs it only when it is exactly empty, so Nothing or "" gives True while "   " or
            ' "abc" gives False.
            If sMaq <> "S" Then
                If Trim(sVersao) <> String.Empty AndAlso _
                   _Util.TestData(sVersao) Then
                    If objUteis.CToD(Trim(sVersao)) < objUteis.CToD("01/04/2024") Then
                        bRename = True
                    End If
                Else
                    bRename = (sVersao = String.Empty)
                End If
            Else
                bRename = False
            End If

            ' From here bRet doubles as the run flag. When it is False the method leaves at the
            ' final Else without connecting.
            bRet = bRename

            _Util.Debug(" 3º fase Verifica Banco Conexao " & vbCrLf & _
                        " ip=" & strDados.sIP & _
                        " bd= " & strDados.sBD & _
                        " porta= " & strDados.sPorta & _
                        " usuario= " & strDados.sUser & _
                        " VERIFICABANCO = " & bRet, "P", False)

            If bRet Then

                ' Connects with the master user and password rather than the program's regular
                ' login.
                bRet = sqlAds.GenericConnect(ConexaoADO, strDados.sIP, strDados.sPorta, _
                                            strDados.sUser, strDados.sPWD, strDados.sBD, strDados.iTimer, sVerifica = "S")

                ' The error is shown with wTela as owner when there is one, then the method exits
                ' with False.
                If Not bRet Then
                    If wTela IsNot Nothing Then
                        MessageBox.Show(wTela, "Não Foi Possível Conectar ao Banco De Dados Com Dados do Usuario Master.", "Erro Alteração", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show("Não Foi Possível Conectar ao Banco De Dados Com Dados do Usuario Master.", "Erro Alteração", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
                _Util.Debug(" 4º fase Verifica Banco " & vbCrLf & _
                            " conexao=" & ConexaoADO.ConnectionString, "P", False)
                sql.Connection = ConexaoADO

                If Not bRet Then Exit Function

                ' Reset so that any early exit below returns False until the general script
                ' succeeds.
                bRet = False
                FormMensagem.lblMSG.Text = "Verificando Banco de Dados"
                FormMensagem.Show()
                FormMensagem.lblMSG.Refresh()
                FormMensagem.Refresh()
                sql.Connection = ConexaoADO

                Try


                    ' Verifica_Tabela returns a numeric "tabela" column. A value above 5 takes the
                    ' full path (NCM cleanup, initial script, store code, alteration script);
                    ' anything else sets bEstruturaRedux.
                    sql.CommandText = Script.Verifica_Tabela

                    If sqlAds.GenericReadSql(dtTable, sql, "Tabela", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then
                        If Convert.ToInt32(dtTable.Rows(0).Item("tabela")) > 5 Then

                            FormMensagem.lblMSG.Text = "Limpando Ncm"
                            FormMensagem.Show()
                            FormMensagem.lblMSG.Refresh()
                            FormMensagem.Refresh()

                            ' Always True at this point, so AlterarTabelas is told to prompt when
                            ' the store code is empty.
                            bTirarLixo = True

                            ' A cleanup failure is only shown; the update continues.
                            Try
                                Limpancm(sql)
                            Catch ex As Exception
                                MessageBox.Show(wTela, ex.Message, "Erro VerificaBanco(LimpaNcm)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try

                            FormMensagem.lblMSG.Text = "Efetuando Alteração no Banco"
                            FormMensagem.lblMSG.Refresh()
                            FormMensagem.Refresh()

                            ' Failure of the initial script closes the progress window and exits
                            ' with False.
                            sql.CommandText = Script.Inicial
                            If Not sqlAds.GenericExecSqlNonQuery(sql, True, False, False, True) Then
                                Auxiliar.FechaShow(FormMensagem)
                                MessageBox.Show("Não Foi Possivel Gravar Alterações Inicial no Bando de Dados!", "Erro Alteração", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Function
                            End If

                            ' With bExisteTabelas True, AlterarTabelas either returns True with a
                            ' code, written back into sCodLoja for the steps below, or throws. Its
                            ' exception reaches the handler here and is rewrapped.
                            If AlterarTabelas(FormMensagem, sCodLoja, bTirarLixo, sql) Then


                                ' The alteration script is parameterized by the confirmed store
                                ' code.
                                sql.CommandText = Script.Alteracao

                                With sql.Parameters
                                    .Clear()
                                    .AddWithValue("@CODLOJA", Trim(sCodLoja))
                                End With

                                ' Success just falls through to the general script. Failure
                                ' reports the error and exits with False.
                                If sqlAds.GenericExecSqlNonQuery(sql, True, False, False, True) Then
                                Else
                                    Auxiliar.FechaShow(FormMensagem)
                                    If wTela IsNot Nothing Then
                                        MessageBox.Show(wTela, "Não Foi Possível Efetuar As Alterações no Banco De Dados", "Erro Alteração", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Else
                                        MessageBox.Show("Não Foi Possível Efetuar As Alterações no Banco De Dados", "Erro Alteração", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                    Exit Function
                                End If
                            End If

                        Else
                            bEstruturaRedux = True
                        End If
                    Else
                        bEstruturaRedux = True
                    End If

                    FormMensagem.lblMSG.Text = "Atualizando o Banco de Dados"

                    FormMensagem.Show()
                    FormMensagem.lblMSG.Refresh()
                    FormMensagem.Refresh()

                    ' The general script runs on both paths. Parameters added earlier are still on
                    ' the command.
                    sql.CommandText = Script.ScriptGeral(bEstruturaRedux)

                    If sqlAds.GenericExecSqlNonQuery(sql, True, False, False, True) Then

                        FormMensagem.lblMSG.Text = "Deletando Tabelas do Banco de Dados"
                        FormMensagem.lblMSG.Refresh()
                        FormMensagem.Refresh()

                        sql.CommandText = Script.DeletaTabela

                        ' The result of the table deletion is ignored, so its failure does not
                        ' stop the seeding steps.
                        sqlAds.GenericExecSqlNonQuery(sql, True, False, False, True)

                        FormMensagem.lblMSG.Text = "Gravando Informações no Banco de Dados"
                        FormMensagem.lblMSG.Refresh()
                        FormMensagem.Refresh()

                        ' With a store code, the tables are seeded for that store. Without one,
                        ' only the reduced path seeds users.
                        If Trim(sCodLoja) <> String.Empty Then

                            ' For ShopDono the store must already exist in TB_EMPRESAS. If it does
                            ' not, the method warns and exits with False even though the general
                            ' script succeeded.
                            If eTipo = Auxiliar.TipoConexao.ShopDono Then
                                sql.CommandText = " SELECT " & _
                                                  " TOP 1 COD_LOJA " & _
                                                  " FROM TB_EMPRESAS " & _
                                                  " WHERE " & _
                                                  " COD_LOJA=@CODLOJA"
                                With sql.Parameters
                                    .Clear()
                                    .AddWithValue("@CODLOJA", Trim(sCodLoja))
                                End With
                                sqlAds.GenericReadSql(dtTableALTERACAO, sql, "TB_EMPRESAS", Nothing, True)
                                If dtTableALTERACAO.Rows.Count = 0 Then
                                    Auxiliar.FechaShow(FormMensagem)
                                    If wTela IsNot Nothing Then
                                        MessageBox.Show(wTela, "A Loja " & Trim(sCodLoja) & " Não Esta Cadastrada no Banco Local." & vbCrLf & "Verifique Obdalin.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Else
                                        MessageBox.Show("A Loja " & Trim(sCodLoja) & " Não Esta Cadastrada no Banco Local." & vbCrLf & "Verifique Obdalin.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    End If
                                    Exit Function
                                End If
                            End If

                            ' The column check keeps a company row without COD_RAMO from throwing.
                            If Publicas.drEmpresa IsNot Nothing Then
                                If Publicas.drEmpresa.Table.Columns.IndexOf("COD_RAMO") >= 0 Then
                                    If Publicas.drEmpresa.Item("COD_RAMO") = "M" OrElse Publicas.drEmpresa.Item("COD_RAMO") = "T" Then
                                        bFim = True
                                    End If
                                End If
                            End If
                            ' bFim chooses the variant of Alimenta_Tabelas, which is run for the
                            ' given store code.
                            sql.CommandText = Script.Alimenta_Tabelas(bFim)

                            With sql.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", Trim(sCodLoja))
                            End With


                            ' The seeding result does not affect the return value.
                            If sqlAds.GenericExecSqlNonQuery(sql, True, False, True, True) Then

                            End If

                        Else
                            ' With no store code, users are seeded only after the reduced
                            ' structure was applied.
                            If bEstruturaRedux Then

                                sql.CommandText = Script.Alimenta_Usuario

                                sqlAds.GenericExecSqlNonQuery(sql, True, False, True, True)

                            End If
                        End If

                        ' Set once the general script succeeded; failures of the later steps,
                        ' other than the ShopDono store check, do not change it.
                        bRet = True
                    Else
                        ' A failed general script exits with False.
                        Exit Function
                    End If

                Catch ex As NullReferenceException
                    Auxiliar.FechaShow(FormMensagem)
                    bRet = False
                    Throw New Exception("VerificaBanco" & vbCrLf & _
                                        "Mensagem: " & ex.Message & vbCrLf & _
                                        "Exceção: " & If(ex.InnerException Is Nothing, "", ex.InnerException.ToString) & vbCrLf & _
                                        "Nome: " & ex.Source & vbCrLf)
                Catch ex As SqlClient.SqlException
                    bRet = False
                    ' This SQL error number gets a fixed permission message instead of the full
                    ' error details.
                    If ex.Number = 1088 Then
                        Auxiliar.FechaShow(FormMensagem)
                        Throw New Exception("VerificaBanco" & vbCrLf & "Usuário Não Tem Permissão Para Alterar Tabelas!")
                    Else
                        Auxiliar.FechaShow(FormMensagem)
                        Throw New Exception("VerificaBanco" & vbCrLf & _
                                        "Mensagem: " & ex.Message & vbCrLf & _
                                        "Erro: " & ex.Errors.ToString & vbCrLf & _
                                        "Linha: " & ex.LineNumber & vbCrLf & _
                                        "Código De Erro: " & ex.ErrorCode & vbCrLf & _
                                        "Status : " & ex.State)
                    End If
                Catch ex As Exception
                    Auxiliar.FechaShow(FormMensagem)
                    bRet = False
                    Throw New Exception("VerificaBanco" & vbCrLf & ex.Message)
                End Try


            Else
                ' Reached when the update chain is not due; bRet is False here.
                Exit Function
            End If
            _Util.Debug(" 5º fase Verifica Banco " & vbCrLf & _
                        " conexao=" & ConexaoADO.ConnectionString, "P", False)
        Catch tex As ThreadAbortException
            ' Thread aborts pass through unwrapped.
            Throw tex
        Catch ex2 As System.Data.SqlClient.SqlException
            _Util.Debug("Erro sql Verifica Banco " & vbCrLf & _
                        ex2.Message, "P", False)
            Auxiliar.FechaShow(FormMensagem)
            bRet = False
            Throw New Exception("VerificaBanco" & vbCrLf & _
                               "Mensagem: " & ex2.Message & vbCrLf & _
                               "Erro: " & ex2.Errors.ToString & vbCrLf & _
                               "Linha: " & ex2.LineNumber & vbCrLf & _
                               "Código De Erro: " & ex2.ErrorCode & vbCrLf & _
                               "Status : " & ex2.State)
        Catch ex As Exception
            ' Exceptions built by the inner handlers are plain Exceptions, so they land here and
            ' receive the "VerificaBanco" prefix a second time.
            _Util.Debug("Erro ex Verifica Banco " & vbCrLf & _
                        ex.Message, "P", False)
            Auxiliar.FechaShow(FormMensagem)
            bRet = False
            Throw New Exception("VerificaBanco" & vbCrLf & ex.Message)
        Finally
            _Util.Debug("Finalizando Verifica Banco " & vbCrLf, "P", False)
            ' ConnectionState.Closed is 0, so any other state counts as True and the connection is
            ' closed.
            If ConexaoADO.State Then
                ConexaoADO.Close()
            End If
            ' The progress window may already be closed by an error path; it is closed here only
            ' if still visible.
            If FormMensagem.Visible Then
                Auxiliar.FechaShow(FormMensagem)
            End If
        End Try

        Return bRet

    End Function

#End Region

    ''' <summary>
    ''' True only when the shared user record has a non-empty code, name and password, a positive
    ''' TimeOut, and the current time is within TimeOut minutes of DataLogIn. A session that began
    ''' at t with TimeOut 30 stays valid up to and including t plus 30 minutes.
    ''' </summary>
    Public Shared Function VerificarUsuarioLogado() As Boolean
        Dim bRet As Boolean = False

        Try
            ' A null user record returns False.
            If oUsuarioLogado IsNot Nothing Then
                ' Nothing becomes an empty string and the value is trimmed, and the result is
                ' written back, so the shared record itself is normalized.
                oUsuarioLogado.Codigo = "" & oUsuarioLogado.Codigo
                oUsuarioLogado.Codigo = oUsuarioLogado.Codigo.Trim()

                oUsuarioLogado.Nome = "" & oUsuarioLogado.Nome
                oUsuarioLogado.Nome = oUsuarioLogado.Nome.Trim()

                oUsuarioLogado.Senha = "" & oUsuarioLogado.Senha
                oUsuarioLogado.Senha = oUsuarioLogado.Senha.Trim()

                ' A zero or negative TimeOut always yields False, so such a session never skips
                ' the login dialog.
                If oUsuarioLogado.Codigo <> "" AndAlso _
                   oUsuarioLogado.Nome <> "" AndAlso _
                   oUsuarioLogado.Senha <> "" AndAlso _
                   oUsuarioLogado.TimeOut > 0 Then
                    ' The comparison is inclusive, so the session is still valid at exactly
                    ' DataLogIn plus TimeOut minutes.
                    bRet = (Date.Now() <= oUsuarioLogado.DataLogIn.AddMinutes(oUsuarioLogado.TimeOut))
                End If
            End If
        Catch ex As Exception
            ' Any error during the check yields True, which LoginSistema treats as a valid session
            ' and verifies silently.
            bRet = True
        End Try

        Return bRet
    End Function

End Class
