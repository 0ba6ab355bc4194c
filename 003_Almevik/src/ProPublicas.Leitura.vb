' Reads and writes the store database for a partial ProPublicas class through GenericCommand,
' ADOSeven.GenericSql and the shared connection helpers. Most methods follow the same sequence:
' open a connection with VerDadosInicial or GenericConnect, fill CommandText and parameters, run a
' read or non-query, then close the connection. The shared sCodLoja is the default store code for
' queries. GravaNfcEBanco can retry after a failure and asks the user before giving up.
' LimpaLogSql uses Dados.cfg and online.ini to decide whether the SQL log needs trimming.
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Conexao
Imports Auxiliares
Imports Conexao.StringConexao
Imports Conexao.Util.Server
Imports System.Data.SqlClient

Partial Public Class ProPublicas

    ''' <summary>
    ''' Returns the rows of sSql, or Nothing when the connection fails or an exception occurs; in
    ''' both cases sMsg holds the reason. DesconectarBase sits after the Try, and the Catch handles
    ''' every exception, so the connection is closed on every path.
    ''' </summary>
    Public Shared Function GetTable(ByVal sSql As String, ByVal lstParamName As List(Of String), ByVal lstParamValue As List(Of Object), ByRef sMsg As String) As DataTable
        Dim objCmmComando As New GenericCommand
        Dim objSql As New ADOSeven.GenericSql
        Dim strDados As Util.Server
        Dim dtTabela As DataTable = Nothing

        sMsg = String.Empty

        Try
            If VerDadosInicial(Nothing, strDados, objCmmComando.Connection, False, False, sCodLoja, False) Then
                'conectou
                objCmmComando.CommandText = sSql

                'checa parametetros
                With objCmmComando.Parameters
                    .Clear()
                    ' The two lists are matched by index, so lstParamValue needs at least as many
                    ' entries as lstParamName.
                    For Cont As Integer = 0 To lstParamName.Count - 1
                        'se for codloja e null
                        If String.Compare(lstParamName(Cont), "@codloja", True) = 0 AndAlso lstParamValue(Cont) = Nothing Then
                            ' The store code is written back into the caller's list, so the caller
                            ' sees the filled value after the call.
                            lstParamValue(Cont) = sCodLoja
                        End If
                        .AddWithValue(lstParamName(Cont), lstParamValue(Cont))
                    Next
                End With

                objSql.GenericReadSql(dtTabela, objCmmComando, "TB_TEF")
            Else
                sMsg = "Não Foi Possível Conectar Com o Banco de Dados."
            End If
        Catch ex As Exception
            sMsg &= "Erro GetTable - " & ex.Message
        End Try
        DesconectarBase(objCmmComando.Connection)
        Return dtTabela
    End Function

    ''' <summary>
    ''' Works like GetTable, but tpConexao chooses which connection VerDadosInicial opens, and the
    ''' result table is named TB_DADOS instead of TB_TEF.
    ''' </summary>
    Public Shared Function GetTableTpConexao(ByVal sSql As String, ByVal lstParamName As List(Of String), ByVal lstParamValue As List(Of Object), ByRef sMsg As String, ByVal tpConexao As Auxiliar.TipoConexao) As DataTable
        Dim objCmmComando As New GenericCommand
        Dim objSql As New ADOSeven.GenericSql
        Dim strDados As Util.Server
        Dim dtTabela As DataTable = Nothing

        sMsg = String.Empty

        Try
            If VerDadosInicial(Nothing, strDados, objCmmComando.Connection, False, False, sCodLoja, False, False, False, tpConexao) Then
                'conectou
                objCmmComando.CommandText = sSql

                'checa parametetros
                With objCmmComando.Parameters
                    .Clear()
                    For Cont As Integer = 0 To lstParamName.Count - 1
                        'se for codloja e null
                        If String.Compare(lstParamName(Cont), "@codloja", True) = 0 AndAlso lstParamValue(Cont) = Nothing Then
                            lstParamValue(Cont) = sCodLoja
                        End If
                        .AddWithValue(lstParamName(Cont), lstParamValue(Cont))
                    Next
                End With

                objSql.GenericReadSql(dtTabela, objCmmComando, "TB_DADOS")
            Else
                sMsg = "Não Foi Possível Conectar Com o Banco de Dados."
            End If
        Catch ex As Exception
            sMsg &= "Erro GetTableTpConexao - " & ex.Message
        End Try
        DesconectarBase(objCmmComando.Connection)
        Return dtTabela
    End Function

    ''' <summary>
    ''' Looks up a code from its description and returns it as Object, or objDefault when
    ''' pesquisaString is Nothing, the read does not succeed, or any exception occurs. An empty
    ''' result also returns the default: Rows(0) throws, and the Catch returns objDefault.
    ''' </summary>
    Public Shared Function GetTipoTab(ByVal pesquisaString As String, ByVal tipoString As String, Optional ByVal objDefault As Object = "") As Object
        Dim objSql As New ADOSeven.GenericSql
        Dim objComm As New GenericCommand
        Dim objDataTable As New DataTable

        Try
            Dim sFld As String = ""
            Dim sTable As String = ""

            ' Uses the shared GenericConnection rather than opening its own connection, so nothing
            ' is disconnected here.
            objComm.Connection = GenericCommand.GenericConnection

            If Not pesquisaString Is Nothing Then

                ' UCase makes the match case-insensitive, so "ocorrencia_estoque" selects the same
                ' branch. sFld is the column read from the first row.
                Select Case UCase(tipoString)
                    Case "OCORRENCIA_ESTOQUE"
                        sFld = "TIP_OCORRENCIA_ESTOQUE"
                        sTable = "OCORRENCIA"

                        objComm.CommandText = "SELECT TIP_OCORRENCIA_ESTOQUE FROM TB_OCORRENCIA_ESTOQUE WHERE DSC_OCORRENCIA_ESTOQUE = @pesquisa"
                End Select

                objComm.Parameters.AddWithValue("@pesquisa", pesquisaString)
                If objSql.GenericReadSql(objDataTable, objComm, sTable) Then
                    'retorna o campo da tabela de codigo
                    Return objDataTable.Rows(0).Item(sFld)
                Else
                    Return objDefault
                End If
            Else
                Return objDefault
            End If
        Catch e As Exception
            Return objDefault
        End Try

    End Function

    ''' <summary>
    ''' Writes the NFC-e fields of a sale through the UpdateCfe statement chosen by sTpMov and
    ''' returns whether the write succeeded. sErrer controls the loop: "S" ends it, "A" retries
    ''' without asking, and "N" asks the user whether to try again. For example, a deadlock sets
    ''' "A", so the loop sleeps one second and writes again; any other error leaves "N" and shows
    ''' the prompt.
    ''' </summary>
    Public Shared Function GravaNfcEBanco(ByVal strNfce As DadosNfcE, ByVal strVenda As VendaNfcE, ByRef sMsg As String) As Boolean
        Dim objComD As New GenericCommand
        Dim objSql As New ADOSeven.GenericSql
        Dim strDados As Util.Server

        Dim bRet As Boolean = False
        Dim objErro As Exception = Nothing
        Dim sErrer As String = "N"

        objLogERR.LogSimples(vbTab & vbTab & ">> GravandoNfcEBanco")
        Do While sErrer <> "S"
            Try
                'conecta no banco daquela loja

                objErro = Nothing
                ' Each pass starts clean, so an error left over from an earlier pass cannot
                ' trigger logging or the prompt.
                sErrer = "N"

                If Not VerDadosInicial(Nothing, strDados, objComD.Connection, False, False, sCodLoja, False) Then
                    Throw New Exception("Sem Conexão Com a Base de Dados Local, Verifique !")
                End If
                objLogERR.LogSimples(vbTab & vbTab & ">> GravandoNfcEBanco: Parametros")
                'update do nucupon
                objComD.CommandText = StringConexao.UpdateCfe(strNfce.sTpMov)

                With objComD.Parameters
                    .Clear()
                    .AddWithValue("@NROFABRICACAO", DBNull.Value)
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@DTAHRAVENDA", strVenda.sDtaVda)
                    .AddWithValue("@NROVENDA", strVenda.sNroVda)
                    ' A discount value goes in only when the flag is "D$". Any other flag stores
                    ' 0, and sVlrAcrDesc must then convert to Decimal without error.
                    If strVenda.sFlgAcrDesc = "D$" Then
                        .AddWithValue("@VLRDESC", Convert.ToDecimal(strVenda.sVlrAcrDesc))
                    Else
                        .AddWithValue("@VLRDESC", 0)
                    End If

                    .AddWithValue("@NROSERIE", strNfce.sNumSerie)
                    .AddWithValue("@NROMODELO", strNfce.sNumModelo)
                    .AddWithValue("@NROCONTROLE", strNfce.sNumNfce)
                    .AddWithValue("@NROPROTOCOLO", If(strNfce.sProtocolo Is Nothing, "", strNfce.sProtocolo))
                    ' A blank or whitespace-only CNPJ/CPF is stored as database NULL rather than
                    ' as an empty string.
                    .AddWithValue("@NROCNPJCPF", IIf(strVenda.sCnpjCpf Is Nothing OrElse strVenda.sCnpjCpf.ToString.Trim = String.Empty, DBNull.Value, strVenda.sCnpjCpf))
                    .AddWithValue("@STSCFEC", strNfce.sTpMov)
                    ' A cancellation ("C") binds the cancellation number and key; every other
                    ' movement binds the key to @KEYACESSO instead. Which names UpdateCfe expects
                    ' therefore depends on sTpMov.
                    If strNfce.sTpMov = "C" Then
                        .AddWithValue("@NROCANCELAMENTO", IIf(strNfce.sNumNfceCancel Is Nothing OrElse strNfce.sNumNfceCancel.ToString.Trim = String.Empty, DBNull.Value, strNfce.sNumNfceCancel))
                        .AddWithValue("@KEYCANCELAMENTO", strNfce.sChaveAcesso)
                    Else
                        .AddWithValue("@KEYACESSO", strNfce.sChaveAcesso)
                    End If
                End With

                objLogERR.LogSimples(vbTab & vbTab & ">> GravandoNfcEBanco: Gravando")
                bRet = objSql.GenericExecSqlNonQuery(objComD, False, False, True)
                ' If the non-query returns False without throwing, sErrer stays "N" and objErro
                ' stays Nothing, so the prompt shows only the generic text.
                If bRet Then
                    sErrer = "S"
                End If

                objLogERR.LogSimples(vbTab & vbTab & "<< GravandoNfcEBanco: Gravado")
            Catch ex As SqlException
                bRet = False
                objErro = ex
                '1205 = transação morta
                If ex.Number = 1205 Then
                    ' The pause and DoEvents keep the UI responsive while waiting out the deadlock
                    ' before the next pass.
                    Threading.Thread.Sleep(1000)
                    Application.DoEvents()
                    sErrer = "A"
                End If
            Catch ex As Exception
                bRet = False
                objErro = ex
            End Try

            If Not objErro Is Nothing Then
                ' Failures while logging or registering the occurrence are swallowed, so a logging
                ' error cannot stop the retry loop.
                Try
                    objLogERR.LogSimples(vbTab & objErro.ToString)
                    ' The occurrence is tied to the sale number and to the company's billing date
                    ' from drEmpresa.
                    Util.Registra_Ocor(strVenda.sNroVda & vbNewLine & objErro.ToString, objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "K", strVenda.sNroVda, "ADMIN", objComD.Connection)
                Catch ex As Exception

                End Try
            End If
            DesconectarBase(objComD.Connection)

            If sErrer = "N" Then
                ' Answering Yes keeps sErrer at "N", so the whole write runs again with a new
                ' connection.
                If MessageBox.Show(Nothing, "(NFCe) Erro ao Gravar Informações na Base de Dados !" & vbCrLf & If(objErro Is Nothing, "", objErro.Message & vbCrLf) & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.No Then
                    sErrer = "S"
                End If
            End If
        Loop

        objLogERR.LogSimples("<< GravaNfcEBanco: " & bRet.ToString)

        If bRet Then
            objErro = Nothing
        End If

        Return bRet
    End Function


    ''' <summary>
    ''' Unlike the other members this is an instance method. Any exception, such as a missing
    ''' folder, makes dirString Nothing instead of an empty array, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Sub LerDiretorio(ByRef dirString() As String, ByVal pathString As String, Optional fileString As String = "*.*")
        Try
            dirString = System.IO.Directory.GetFiles(pathString, fileString)
        Catch ex As Exception
            dirString = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Loads the configuration rows of a section into dtSecao for the given store and connection
    ''' type. When nothing matches, dtSecao is a new empty table rather than Nothing.
    ''' </summary>
    Public Shared Sub LerSecao(ByVal wTela As IWin32Window, ByVal sSecao As String, ByRef dtSecao As DataTable, ByVal eTipoIni As ConfiguracaoEnum, ByVal sTerminal As String, ByVal sCodLoja As String, ByVal tpConexao As Auxiliar.TipoConexao)
        Dim dtRetSecao As New DataTable
        Dim objSql As New ADOSeven.GenericSql
        Dim stpDados As New Util.Server
        Dim objComD As New GenericCommand
        Dim objCon As New SqlConnection
        Dim sMsg As String = New String("")
        Try
            dtSecao = New DataTable

            ' Only SeteShop settings are per terminal. For other types the terminal is cleared, so
            ' StringConexao.LerSecao receives True and builds the query without the terminal
            ' filter.
            If eTipoIni <> ConfiguracaoEnum.SeteShop Then
                sTerminal = String.Empty
            End If

            If VerDadosInicial(wTela, stpDados, objCon, False, False, sCodLoja, False, False, False, tpConexao) Then
                objComD.Connection = objCon

                ''Cmd do objSql
                objComD.CommandText = StringConexao.LerSecao(sTerminal.Trim = String.Empty)
                With objComD.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja)
                    ' The section name is upper-cased before binding, so callers can pass it in
                    ' any case.
                    .AddWithValue("@DSCSECAO", sSecao.ToUpper)
                    .AddWithValue("@FLGTIPO", Convert.ToInt32(eTipoIni))
                    .AddWithValue("@CODUSUARIOSISTEMA", sUser)
                    .AddWithValue("@CODTERMINAL", sTerminal)
                End With


                If objSql.GenericReadSql(dtRetSecao, objComD, "TB_CONFIGURACAO") Then
                    If dtRetSecao.Rows.Count > 0 Then
                        dtSecao = dtRetSecao
                    End If
                End If
            Else
                sMsg = "Não Foi Possivel Conecar na Base "
                If tpConexao = Auxiliar.TipoConexao.Online Then
                    sMsg &= " Online."
                Else
                    sMsg &= "Local."
                End If
                Throw New Exception("Erro Configuracao - " & ControlChars.NewLine & sMsg)
            End If
        Catch ex As Exception
            Throw New Exception("Erro Configuracao - " & ControlChars.NewLine & ex.Message)
        Finally
            ' Runs on success and on failure, closing objCon after the exception has been
            ' rethrown.
            objSql.GenericDisconnect(objCon)
        End Try
    End Sub

    ''' <summary>
    ''' Trims the SQL log of the database in strDados at most once per log month, unless
    ''' bForcaLimpeza is set. When all four credential fields are Nothing, the connection data comes
    ''' from Dados.cfg, in the section chosen by eTipo.
    ''' </summary>
    Public Shared Sub LimpaLogSql(ByVal strDados As Util.Server, ByVal eTipo As Auxiliar.TipoConexao, ByVal bCript As Boolean, ByVal sCodLoja As String, ByVal bForcaLimpeza As Boolean)
        Dim objComm As New GenericCommand
        Dim objSql As New ADOSeven.GenericSql
        Dim objDt As New DataTable
        Dim objCon As New SqlConnection
        Dim sMes As New String(String.Empty)
        Dim sIni As New String(String.Empty)
        Dim dtLog As New DateTime
        Dim dcTotal As New Decimal
        Try
            sIni = CurDir() & "\Dados.cfg"

            'Lê dados de Servidor
            If strDados.sIP Is Nothing AndAlso strDados.sBD Is Nothing AndAlso strDados.sPWD Is Nothing AndAlso strDados.sUser Is Nothing Then
                strDados = New Util.Server
                If strDados.sIP Is Nothing Then strDados.sIP = String.Empty
                If strDados.sBD Is Nothing Then strDados.sBD = String.Empty
                If strDados.sPWD Is Nothing Then strDados.sPWD = String.Empty
                If strDados.sUser Is Nothing Then strDados.sUser = String.Empty

                If bCript = False Then
                    If strDados.sPorta Is Nothing Then strDados.sPorta = objAUX.Cript("1433", "X")
                Else
                    If strDados.sPorta Is Nothing Then strDados.sPorta = "1433"
                End If
                ' An unset timer (0) becomes 60.
                If strDados.iTimer = Nothing Then strDados.iTimer = 60

                Select Case eTipo
                    Case Auxiliar.TipoConexao.Local
                        sSecao = "IXROVEL"
                    Case Else
                        sSecao = "ONLINE"
                End Select

                objINI.VarIni(sSecao, "IP", strDados.sIP, sIni)
                objINI.VarIni(sSecao, "SenhaMaster", strDados.sPWD, sIni)
                objINI.VarIni(sSecao, "UserMaster", strDados.sUser, sIni)
                objINI.VarIni(sSecao, "Banco", strDados.sBD, sIni)
                objINI.VarIni(sSecao, "Porta", strDados.sPorta, sIni)
                objINI.VarIni(sSecao, "Time-Out", strDados.iTimer, sIni)

                ' Values loaded from the file are treated as not yet passed through Cript, so the
                ' block below runs Cript on them.
                bCript = False
            End If

            ' Returns without connecting when the user or password is empty.
            If strDados.sUser <> String.Empty AndAlso strDados.sPWD <> String.Empty Then
                If Not bCript Then
                    strDados.sIP = objAUX.Cript(strDados.sIP)
                    strDados.sPorta = objAUX.Cript(strDados.sPorta)
                    strDados.sBD = objAUX.Cript(strDados.sBD)
                    strDados.sPWD = objAUX.Cript(strDados.sPWD)
                    strDados.sUser = objAUX.Cript(strDados.sUser)
                End If
            Else
                Exit Sub
            End If

            If objSql.GenericConnect(objCon, strDados.sIP, strDados.sPorta, strDados.sUser, strDados.sPWD, strDados.sBD, strDados.iTimer, True) Then
                objComm.Connection = objCon
                ' sMes is compared with the month of the log date. When they match, the cleanup is
                ' skipped unless it is forced.
                objINI.VarIni("Log", "Mes", sMes, CurDir() & "\online.ini")
                objComm.CommandText = StringConexao.LogSql
                If objSql.GenericReadSql(objDt, objComm, "Log") Then
                    If objDt.Rows.Count > 0 Then
                        dtLog = objDt.Rows(0).Item("Data")
                        If (dtLog.Month.ToString <> sMes) OrElse bForcaLimpeza Then
                            If objDt.Rows(0).Item("MAXIMO") > 0 Then
                                ' Trimming starts only above 80% of MAXIMO and trims to 10% of it.
                                ' For example, MAXIMO 1000 and TAMANHO 850 give 800 < 850, so
                                ' LimpaLogSql receives 100; with TAMANHO 700 nothing runs.
                                dcTotal = (objDt.Rows(0).Item("MAXIMO") * 80) / 100
                                If dcTotal < objDt.Rows(0).Item("TAMANHO") Then
                                    dcTotal = (objDt.Rows(0).Item("MAXIMO") * 10) / 100

                                    objComm.CommandText = StringConexao.LimpaLogSql(objDt.Rows(0).Item("NAME"), dcTotal)
                                    If objSql.GenericExecSqlNonQuery(objComm) Then
                                        objINI.VarIni("Log", "Mes", dtLog.Month, CurDir() & "\online.ini")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As SqlException
            ' SQL error 1088 shows only the permission message; other SQL errors also show the
            ' server text.
            If ex.Number = 1088 Then
                MessageBox.Show("Usuário Não Tem Permissão Para Limpar Logs no Banco de Dados !", "Erro sql LimpaLog", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Usuário Não Tem Permissão Para Limpar Logs no Banco de Dados !" & ControlChars.NewLine & ex.Message, "Erro sql LimpaLog", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show("Usuário Não Tem Permissão Para Limpar Logs no Banco de Dados !" & ControlChars.NewLine & ex.Message, "Erro LimpaLog", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            objSql.GenericDisconnect(objCon)
        End Try
    End Sub

    ''' <summary>
    ''' Returns NOME_CONTATO from the first contact row found for sCliente, or "" when there is
    ''' none. The caller supplies the connection and keeps ownership of it, since this function does
    ''' not close it.
    ''' </summary>
    Public Shared Function PegaEmail(ByVal sCliente As String, ByVal oConexao As Object) As String
        Dim objDt As New DataTable
        Dim objComm As New GenericCommand
        Dim objSql As New ADOSeven.GenericSql

        Try
            PegaEmail = ""

            objComm.Connection = oConexao
            objComm.CommandText = StringConexao.Contato(sCliente)
            If objSql.GenericReadSql(objDt, objComm, "TB_CONTATO") Then
                If objDt.Rows.Count > 0 Then
                    PegaEmail = objDt.Rows(0)("NOME_CONTATO")
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown with a prefix instead of returning "", so callers can tell a
            ' failure apart from a client with no contact.
            Throw New Exception("Erro PegaEmail" & ControlChars.NewLine & ex.Message)
        End Try
    End Function
End Class
