' Shared helpers for the store application: status texts, shared state such as the settlement flag
' and report table, and functions that read the database, check permissions and handle log files.
' Queries go through ADOSeven.GenericSql.GenericReadSql with a parameterized GenericCommand bound
' to GenericConnection or to a connection the caller passes in. Permission checks ask
' Conexao.Permissao about a numbered module function and, for some checks, fall back to a login
' dialog so another user can authorize. Most query functions create their own local command, table
' and reader, which hide the module-level fields of the same names, so calls do not share state.
' AutorizarDesconto instead reuses the module-level oSqlCMD.
Imports System.IO
Imports Auxiliares
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.GenericCommand
Imports TorneRia.ShowAlert
Imports Utilitarios
Imports Almevik
Imports TorneRia.ClassPrint
Imports Conexao.ADOSeven
Imports TorneRia.Funcoes

Partial Public Module Publicas
    Public bTraceNet As Boolean
    Public bTraceLog As Boolean
    Public Const QtdRelat As Integer = 12
    Public Const cstretOk As String = ""
    Public Const cstretFncInexistente As String = "Funcao Inexistente"
    Public Const cstretSqlDesconect As String = "Sem Conexao com Base de Dados"
    Public Const cstretAbandonar As String = "Finalizado Pelo Operador"
    Public Const cstretErrodoSistema As String = "Erro no Sistema"
    Private Const cstSepCampo As String = "="
    Private bQuitacao As Boolean = False
    ''' <summary>Raised while the settlement (072) is paying titles.</summary>
    Public Property Quitacao As Boolean
        Get
            Return bQuitacao
        End Get
        Set(value As Boolean)
            bQuitacao = value
        End Set
    End Property

    Public ttCliObs As Publicas.TTB_CLI_OBS


    Public sTextoADD As String

    Public sNotaFiscal As String
    Public cstSepEnv = "|"

    ''' <summary>
    ''' VB array bounds give the highest index, so with QtdRelat = 12 this array has 13 elements,
    ''' indexes 0 through 12.
    ''' </summary>
    Public ttRelatorio(Publicas.QtdRelat) As tRelatorio
    Public oTitulo As Titulo = Nothing
    Public oLoja As StructureLoja = Nothing
    Private osFile As New SFiles

    Private clsFUN As New SFuncoes

    Private clsPrazo As New Diversos

    Private dPrazo As Decimal = 0

    Private oData As New Auxiliares.Data

    Private oMsg As New FrmShowAlert

    Private oJuros As New Juros


    Private oSqlCMD As New Conexao.GenericCommand

    Private oAdoSeven As New ADOSeven.GenericSql

    Private daux7 As Decimal
    Private daux8 As Decimal
    Private dDif As Decimal

    Private oTable As New DataTable

    ''' <summary>
    ''' In a multi-name As New declaration, each name gets its own new String instance.
    ''' </summary>
    Private sSQL, sLinha1, sLinha2, sLinha3, sLinha4, sLinha5 As New String(String.Empty)

    Private sReplicate, sReplicate2, sReplicate3 As New String(String.Empty)

    Private sBuffer As New String(String.Empty)
    Private sFile As New String(String.Empty)
    Private sCodProd As New String(String.Empty)
    Private sCodDep As New String(String.Empty)

    Private sDscProd As New String(String.Empty)
    Private sNroVda, sDtaVda As New String(String.Empty)
    Private sCodCliente As New String(String.Empty)
    Private sNroTit, sAux1 As New String(String.Empty)
    Private sExterno As New String(String.Empty)

    Private _Path As New String(String.Empty)

    Private oUtil As New Conexao.Util

    Private frmUser As New FormLogSql

    ''' <summary>
    ''' Always starts from an empty file: any existing file with the name is deleted before
    ''' CriarArquivo opens fs, and the seek then places writes at its end. Any exception, including
    ''' one from the delete, returns False.
    ''' </summary>
    Private Function AbreArqRPF(fileName As String, ByRef fs As FileStream) As Boolean

        Try
            If File.Exists(fileName) Then
                'Se existir, deleta

                File.Delete(fileName)
            End If
            If osFile.CriarArquivo(fileName, fs, 10000) Then
                fs.Seek(0, SeekOrigin.End)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Appends one "NAME=value" line to sText, with the name taken from the enum member:
    ''' underscores become hyphens and every "tp" is removed, so a member named tpNome_Cliente
    ''' produces "Nome-Cliente=". A Nothing or "?" content adds nothing.
    ''' </summary>
    Public Sub AddInTxt(ByRef sText As String, eCliente As clienteEnum, sConteudo As String)
        If sConteudo IsNot Nothing Then
            If sConteudo <> "?" Then
                sText += eCliente.ToString.Replace("_", "-").Replace("tp", "") + "=" + sConteudo + vbNewLine
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs the same Atualiza_Saldo query twice, first for titles in state "S" (balance), then in
    ''' state "E" (charges), both with open status "A". Outputs are zeroed first, so a failed read
    ''' leaves 0. The result is True when either read succeeds. Errors are rethrown with the
    ''' function name prefixed.
    ''' </summary>
    Public Function AtualizaSaldoEncargo(codCliente As String, ByRef dSaldo As Decimal, ByRef dEncargo As Decimal) As Boolean
        Dim oAdoSeven As New ADOSeven.GenericSql
        Dim oSqlCMD As New Conexao.GenericCommand
        Dim oTable As New DataTable
        Dim sSQL As String = String.Empty

        AtualizaSaldoEncargo = False
        dEncargo = 0
        dSaldo = 0
        Try
            sSQL = ComandoTxt.Atualiza_Saldo
            oSqlCMD.Connection = GenericConnection
            oSqlCMD.CommandText = sSQL

            With oSqlCMD.Parameters
                .AddWithValue("@codCliente", codCliente)
                .AddWithValue("@codrelacionado", codCliente)
                .AddWithValue("@codEstadoTitulo", "S")
                .AddWithValue("@statusTitulo", "A")
                .AddWithValue("@STSTITULOFINANCEIRO", "A")
            End With
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "SALDO") Then
                dSaldo = oTable.Rows(0)("VLR_TITULO")
                AtualizaSaldoEncargo = True
            End If
            ' Clearing the rows and parameters lets the second query run on the same command and
            ' table with only its own five parameters and results.
            oTable.Clear()
            oSqlCMD.Parameters.Clear()

            With oSqlCMD.Parameters
                .AddWithValue("@codCliente", codCliente)
                .AddWithValue("@codrelacionado", codCliente)
                .AddWithValue("@codEstadoTitulo", "E")
                .AddWithValue("@statusTitulo", "A")
                .AddWithValue("@STSTITULOFINANCEIRO", "A")
            End With
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "ENCARGO") Then
                dEncargo = oTable.Rows(0)("VLR_TITULO")
                AtualizaSaldoEncargo = True
            End If
        Catch ex As Exception
            Throw New Exception("Erro AtualizaSaldoEncargo - " + vbNewLine + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Grants cancellation only when the user holds module function 13 in the store. Unlike the 349
    ''' checks, it passes True as the last argument and shows no login fallback.
    ''' </summary>
    Public Function AutorizarCancelamentoTitulo(nroUsuario As String, sCodLoja As String) As Boolean
        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(13, nroUsuario, sCodLoja, GenericConnection, True) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            AutorizarCancelamentoTitulo = Nothing
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Asks the operator first, with a different prompt for a dependent. After a Yes, the current
    ''' user's module 349 permission is checked. If that fails, a login form for module 349 lets
    ''' another user authorize. The form takes its store from ProPublicas.sCodLoja, not from
    ''' sCodloja. A No returns False with no permission check.
    ''' </summary>
    Public Function AutorizarClienteBloqueado(sUsuario As String, sCodloja As String, Optional bDEP As Boolean = False) As Boolean
        Dim bOK As Boolean = False
        Dim bFormLogin As New Conexao.FormLogSql

        Try

            If bDEP Then
                bOK = MessageBox.Show("Dependente Bloqueado, Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes
            Else
                bOK = MessageBox.Show("Cliente Bloqueado, Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes
            End If

            If bOK Then
                If Conexao.Permissao.Autoriza_Modulo_Funcao(349, sUsuario, sCodloja, GenericConnection) Then
                    Return True
                Else
                    bFormLogin._iModulo = 349
                    bFormLogin._oConexao = GenericConnection
                    bFormLogin._sCodLoja = ProPublicas.sCodLoja
                    bFormLogin.ShowDialog()
                    If bFormLogin._bAcesso Then
                        Return True
                    Else
                        MessageBox.Show("Usuário Não Autorizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                End If
            Else
                Return False
            End If

        Catch ex As Exception

            AutorizarClienteBloqueado = Nothing
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' With bMsg, PedeAutorizacao(sTipo) decides whether to continue; without it, the prompt is
    ''' skipped. Authorization then needs module 349 for the user or a successful Permissao.Login. A
    ''' refused prompt leaves the False set at the start. Exceptions are rethrown.
    ''' </summary>
    Public Function AutorizarDebitosVencidos(sUsuario As String, sCodLoja As String, bMsg As Boolean, sTipo As String) As Boolean
        Dim bOK As Boolean
        Dim sSenha As String = String.Empty
        Try
            AutorizarDebitosVencidos = False
            bOK = False
            If bMsg Then
                bOK = PedeAutorizacao(sTipo)
            Else
                bOK = True
            End If

            If bOK Then
                If Conexao.Permissao.Autoriza_Modulo_Funcao(349, sUsuario, sCodLoja, GenericConnection) Then
                    Return True
                Else
                    If Permissao.Login(349, sSenha, Nothing, ProPublicas.sCodLoja, GenericConnection) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same flow as AutorizarDebitosVencidos, except that exceptions are caught here and the
    ''' function returns False.
    ''' </summary>
    Public Function AutorizarDataVencida(sUsuario As String, sCodLoja As String, bMsg As Boolean, sTipo As String) As Boolean
        Dim bOK As Boolean = False
        Dim sSenha As String = String.Empty
        Try
            bOK = False
            AutorizarDataVencida = False
            If bMsg Then
                bOK = PedeAutorizacao(sTipo)
            Else
                bOK = True
            End If

            If bOK Then
                If Conexao.Permissao.Autoriza_Modulo_Funcao(349, sUsuario, sCodLoja, GenericConnection) Then
                    Return True
                Else
                    If Permissao.Login(349, sSenha, Nothing, ProPublicas.sCodLoja, GenericConnection) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Needs module 601 first, then compares the requested percentage with the user's
    ''' LIM_DESC_DIGITADO unless MASTER is "S". For example, a limit of 10 rejects "15" and accepts
    ''' "10", since only a greater value fails. A missing limit becomes 0 through ISNULL, so a
    ''' non-master user with no limit is refused any positive discount. Exceptions are caught and
    ''' give False.
    ''' </summary>
    Public Function AutorizarDesconto(sUsuario As String, pctDesc As String, sCodLoja As String) As Boolean
        Dim oTable As New DataTable

        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(601, sUsuario, sCodLoja, GenericConnection) Then
                oSqlCMD.Connection = GenericConnection
                oSqlCMD.CommandText =
                    " SELECT " &
                        " ISNULL(LIM_DESC_DIGITADO,0) AS LIM_DESC_DIGITADO, " &
                        " ISNULL(MASTER,'N') AS MASTER " &
                    " FROM TB_USUARIO_SISTEMA " &
                    " WHERE " &
                        " COD_USUARIO_SISTEMA = @codUsuario"
                ' oSqlCMD is the module-level command kept between calls, so earlier parameters
                ' must be removed before this one is added.
                oSqlCMD.Parameters.Clear()
                oSqlCMD.Parameters.AddWithValue("@codUsuario", sUsuario)

                If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "uSUARIO") Then
                    If oTable.Rows.Count > 0 Then
                        If oTable.Rows(0)("MASTER") <> "S" Then
                            If pctDesc > oTable.Rows(0)("LIM_DESC_DIGITADO") Then
                                MessageBox.Show("Desconto Maior Que o Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        End If
                    Else
                        MessageBox.Show("Usuário Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End If
                Else
                    MessageBox.Show("Usuário Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                Return True
            Else
                MessageBox.Show("Usuário Não Tem Permissão Para Dar Desconto !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' A new login form for module 356 is created on each call. bF9 reports the form's F9 flag, and
    ''' when that flag is set the result is False whatever _bAcesso says.
    ''' </summary>
    Public Function AutorizarLimite(sUsuario As String, sCodLoja As String, ByRef bF9 As Boolean) As Boolean
        Try

            frmUser = New Conexao.FormLogSql

            frmUser._sCodLoja = sCodLoja
            frmUser._iModulo = 356
            frmUser.ShowDialog()
            bF9 = frmUser._bF9
            If Not frmUser._bF9 Then
                If frmUser._bAcesso Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the observation of the given type for the customer and copies TEXTO from the first row
    ''' into sTexto. The result is True only for non-empty text. When nothing is read, sTexto keeps
    ''' the caller's value. Errors are rethrown with the function name.
    ''' </summary>
    Public Function CheckObs(codCliente As String, codTipoObs As String, ByRef sTexto As String) As Boolean
        Dim oSqlCmd As New Conexao.GenericCommand
        Dim oTable As New DataTable
        Dim sSql As String = String.Empty
        Dim oAdoSeven As New ADOSeven.GenericSql

        CheckObs = False
        Try
            sSql = ComandoTxt.Check_Obs
            oSqlCmd.Connection = GenericConnection
            oSqlCmd.CommandText = sSql

            oSqlCmd.Parameters.AddWithValue("@codCliente", codCliente)
            oSqlCmd.Parameters.AddWithValue("@codTipoObs", codTipoObs)

            If oAdoSeven.GenericReadSql(oTable, oSqlCmd, "OBS") Then
                sTexto = oTable.Rows(0)("TEXTO").ToString
                If sTexto <> String.Empty Then
                    Return True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro CheckObs" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' One file per day and kind: "NET" or "LOG", then DToS of today, then ".log", all appended
    ''' directly to publica.sDirLogSis. That directory text must therefore end with a separator for
    ''' the file to land inside it. An existing file is opened with the last argument True, and a
    ''' new one is created, so several calls on one day use the same file.
    ''' </summary>
    Public Function CreateOpenLogFile(NetOrLog As Boolean, ByRef fs As FileStream) As Boolean
        Dim oAux As New Auxiliares.Auxiliar
        Dim dData As New Auxiliares.Data
        Dim oFiles As New Auxiliares.SFiles

        Dim sNomeArq As String = String.Empty

        If Not Directory.Exists(publica.sDirLogSis) Then
            Directory.CreateDirectory(publica.sDirLogSis)
        End If

        sNomeArq = publica.sDirLogSis
        If NetOrLog Then
            sNomeArq += "NET" + dData.DToS(Now.Date) + ".log"
        Else
            sNomeArq += "LOG" + dData.DToS(Now.Date) + ".log"
        End If

        If File.Exists(sNomeArq) Then
            Return oFiles.AbrirArquivo(sNomeArq, fs, 10000, True)
        Else
            Return oFiles.CriarArquivo(sNomeArq, fs, 10000)
        End If
    End Function

    ''' <summary>
    ''' Shows a progress alert, then asks EliminaLogs to remove .LOG and .NET files in the log
    ''' directory using sData and the other fixed arguments. The alert is closed after the Try, so
    ''' it closes whether or not the deletion failed.
    ''' </summary>
    Public Function fncLimparLogsSis(sData As String) As Boolean
        Dim oMsg As Auxiliares.FrmShowAlert = Nothing
        Dim sNomeArq As String = String.Empty
        Try
            oMsg = New Auxiliares.FrmShowAlert
            clsFUN.prcDisplay(oMsg, oMsg.lblMSG, "Eliminando Logs do Sistema ...", Nothing, System.Drawing.FontStyle.Regular)

            osFile.EliminaLogs(publica.sDirLogSis + "*.LOG", "2"c, sData, 30)
            osFile.EliminaLogs(publica.sDirLogSis + "*.NET", "2"c, sData, 30)
            fncLimparLogsSis = True
        Catch ex As Exception
            fncLimparLogsSis = False
        End Try
        oMsg.Close()
    End Function

    ''' <summary>
    ''' Counts the letters "a", "m" and "d" in the lowercased format and replaces a run of that many
    ''' letters with the year, month or day, left-padded by PadL to that width. For "dd/mm/aaaa" the
    ''' counts are 2, 2 and 4. Because the count covers the whole format, a letter is replaced only
    ''' when all its occurrences form one run; any letter in literal text, as in "data", raises the
    ''' count so the run no longer matches. Errors give an empty string.
    ''' </summary>
    Public Function FormatarData(dDate As DateTime, sFormato As String) As String
        Dim oStrings As Auxiliares.SStrings = New Auxiliares.SStrings

        Dim nAno As Integer = Nothing
        Dim nMes As Integer = Nothing
        Dim nDia As Integer = Nothing

        Try
            sFormato = sFormato.ToLower
            nAno = Auxiliares.Publicas.objSTR.Occurs(sFormato, "a")
            nMes = Auxiliares.Publicas.objSTR.Occurs(sFormato, "m")
            nDia = Auxiliares.Publicas.objSTR.Occurs(sFormato, "d")

            If nAno > 0 Then
                sFormato = sFormato.Replace(Auxiliares.Publicas.objSTR.Replicate("a", nAno), Trim(Auxiliares.Publicas.objSTR.PadL(CStr(dDate.Year).Trim, nAno, " "c)))
            End If

            If nMes > 0 Then
                sFormato = sFormato.Replace(Auxiliares.Publicas.objSTR.Replicate("m", nMes), Trim(Auxiliares.Publicas.objSTR.PadL(CStr(dDate.Month).Trim, nMes, "0"c)))
            End If

            If nDia > 0 Then
                sFormato = sFormato.Replace(Auxiliares.Publicas.objSTR.Replicate("d", nDia), Trim(Auxiliares.Publicas.objSTR.PadL(CStr(dDate.Day).Trim, nDia, "0"c)))
            End If

            Return sFormato
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Works like FormatarData with "h", "m" and "s". Here "m" means minutes. TimeSpan.Hours
    ''' excludes whole days, so a span of 26 hours formats its hour as 2.
    ''' </summary>
    Private Function FormatarHora(oTime As TimeSpan, sFormato As String) As String
        Dim oStrings As Auxiliares.SStrings = New Auxiliares.SStrings
        Dim nHr As Integer = Nothing
        Dim nMin As Integer = Nothing
        Dim nSeg As Integer = Nothing

        Try
            ' Unlike FormatarData, the format is not lowercased, so "h", "m" and "s" are matched in
            ' lower case only.
            nHr = Auxiliares.Publicas.objSTR.Occurs(sFormato, "h")
            nMin = Auxiliares.Publicas.objSTR.Occurs(sFormato, "m")
            nSeg = Auxiliares.Publicas.objSTR.Occurs(sFormato, "s")

            If nHr > 0 Then sFormato = sFormato.Replace(Auxiliares.Publicas.objSTR.Replicate("h", nHr), Trim(Auxiliares.Publicas.objSTR.PadL(CStr(oTime.Hours).Trim, nHr, "0"c)))
            If nMin > 0 Then sFormato = sFormato.Replace(Auxiliares.Publicas.objSTR.Replicate("m", nMin), Trim(Auxiliares.Publicas.objSTR.PadL(CStr(oTime.Minutes).Trim, nMin, "0"c)))
            If nSeg > 0 Then sFormato = sFormato.Replace(Auxiliares.Publicas.objSTR.Replicate("s", nSeg), Trim(Auxiliares.Publicas.objSTR.PadL(CStr(oTime.Seconds).Trim, nSeg, "0"c)))

            Return sFormato
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Clears codCliente, then runs the query chosen by bReserva on the given connection. The
    ''' result is True only when the first row's codigo is non-empty. An empty codigo falls through
    ''' to the default False. There is no Try here, so database errors reach the caller.
    ''' </summary>
    Public Function GeraCodCliente(ByRef codCliente As String, cn As Object, bReserva As Boolean) As Boolean
        Dim sSql As String
        Dim oAdoSeven As New ADOSeven.GenericSql
        Dim oTable As New DataTable
        Dim oCmd As New GenericCommand

        codCliente = String.Empty

        oCmd.Connection = cn
        oCmd.CommandText = ComandoTxt.Codigo_Cliente(bReserva)
        If oAdoSeven.GenericReadSql(oTable, oCmd, "codCliente") Then
            If oTable.Rows.Count > 0 Then
                If oTable.Rows(0)("codigo").ToString <> String.Empty Then
                    codCliente = oTable.Rows(0)("codigo")
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If


    End Function

    Public Function GeraNroTitulo(ByRef NumeroTitulo As String, oConnection As Object) As Boolean
        Dim sSql As String = String.Empty
        Dim oSqlCMD As New GenericCommand
        Dim oTable = New DataTable
        Dim oAdoSeven As New ADOSeven.GenericSql
        GeraNroTitulo = False
        Try
            sSql = ComandoTxt.NroTitCliente
            oSqlCMD.CommandText = sSql
            oSqlCMD.Connection = oConnection
            oSqlCMD.Parameters.Clear()
            oSqlCMD.Parameters.AddWithValue("@CODRELACIONADO", NumeroTitulo)
            If oAdoSeven.GenericReadSql(oTable, oSqlCMD, "titulo") Then
                NumeroTitulo = GetValueDBNull(oTable.Rows(0)("NRO_TITULO"), 0)
                Return True
            End If
        Catch ex As Exception
            Throw New Exception("Erro GeraNroTitulo - " + Chr(13) + ex.Message)
        End Try
    End Function


End Module
