' Store-side helpers: each database method first calls VerDadosInicial to open a SqlConnection
' (local or online, chosen by TipoConexao), then loads a GenericCommand with a StringConexao
' script and parameters and runs it through GenericSql. The settings methods read or write
' TB_CONFIGURACAO rows keyed by store, section, key, type, system user and terminal. The
' execution-control methods ask the database to record a holder token for a store and method, and
' later clear it. The class-level sCodLoja and sUser are shared state, and ConectarWeb leaves its
' connection in the shared GenericCommand.GenericConnection; CalculaComissao and ConvertFoto touch
' no database.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading

Partial Public Class ProPublicas

#Region "Procedures"

    ''' <summary>
    ''' Looks up an invoice by store, number, series and model and returns one row, or Nothing when
    ''' the connection fails or nothing matches.
    ''' </summary>
    Public Shared Function BuscaNfe(ByVal wTela As IWin32Window, _
                                            ByVal sCodLoja As String, _
                                            ByVal sNroNfe As String, _
                                            ByVal sNroSerie As String, _
                                            ByVal sNroModelo As String) As DataRow
        Try

            Dim objCMD As New GenericCommand
            Dim obj As New SqlConnection
            Dim objAdoSeven As New GenericSql
            Dim objDTB As New DataTable
            Dim objBROW As New FormbrowsePrd
            Dim tpServer As New Util.Server
            Dim sConn As String = New String("")

            Dim objInvoice As DataRow = Nothing

            With objCMD

                ' Only a successful VerDadosInicial assigns obj to the command; on failure the
                ' query is skipped and Nothing is returned.
                If VerDadosInicial(wTela, tpServer, obj, False, False, sConn, True, False, False, Auxiliar.TipoConexao.Online, False) Then

                    .Connection = obj
                    .CommandText = StringConexao.Nfe(sCodLoja, sNroNfe, sNroSerie, sNroModelo)
                    If objAdoSeven.GenericReadSql(objDTB, objCMD, "Nfe", Nothing, True) AndAlso objDTB.Rows.Count > 0 Then
                        ' A single match is returned directly; with several matches the "Nota
                        ' Fiscal" browse lists them and its return value is passed back unchanged.
                        If objDTB.Rows.Count = 1 Then
                            objInvoice = objDTB.Rows(0)
                        Else
                            objInvoice = objBROW.BrowseTable(objDTB, "Nota Fiscal", "A1", False, False, False, True, True, False, False)
                        End If
                    End If

                End If

            End With

            Return objInvoice

        Catch ex As Exception
            ' Callers receive a plain Exception whose message is the method name followed by the
            ' inner message.
            Throw New Exception("Erro BuscaNfe - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Applies the first matching rule in a fixed priority order: quantity flag, responsible
    ''' percentage, non-promotional item with a third discount, address percentage, margin
    ''' percentage, discount-reduced commission, then plain commission. Every result is rounded to
    ''' two decimals through objAUX.FormatDec.
    ''' </summary>
    Public Shared Function CalculaComissao(ByVal dVlrLiquido As Decimal, ByVal iQtd As Decimal, ByVal dPer_Comissao As Decimal, ByVal dPer_Desc_3 As Decimal, ByVal sFlg_Quantidade As String, ByVal dPer_Responsavel As Decimal, ByVal sFlg_Promocao As String, ByVal dPer_Endereco As Decimal, ByVal dPer_Margem As Decimal, ByVal dPer_Desconto As Decimal) As Decimal
        Try
            'Calcula Comissão Atendente
            Dim decBas As Decimal = 0
            ' The comparison is case-sensitive, so only an upper-case "S" selects a flat
            ' percentage of the net value, ignoring quantity.
            If sFlg_Quantidade = "S" Then
                decBas = dVlrLiquido * dPer_Comissao / 100
                Return CDec(objAUX.FormatDec(CStr(decBas), 2, True))
            End If
            ' A positive responsible percentage replaces the commission percentage; e.g. 200 × 3 /
            ' 100 = 6.00.
            If dPer_Responsavel > 0 Then
                decBas = (dVlrLiquido * dPer_Responsavel) / 100
                Return CDec(objAUX.FormatDec(CStr(decBas), 2, True))
            End If
            ' An item not in promotion that carries a third discount earns no commission at all.
            If sFlg_Promocao = "N" And dPer_Desc_3 > 0 Then
                decBas = 0
                Return CDec(objAUX.FormatDec(CStr(decBas), 2, True))
            End If

            ' Per-unit value × percent / 100 × quantity equals net × percent / 100 apart from
            ' intermediate rounding; e.g. 200 over 4 units at 5% gives 50 × 5 / 100 × 4 = 10.00. A
            ' zero iQtd raises a division error here and below, which surfaces as the wrapped
            ' exception.
            If dPer_Endereco > 0 Then
                decBas = (((dVlrLiquido / iQtd) * dPer_Endereco) / 100) * iQtd
                Return CDec(objAUX.FormatDec(CStr(decBas), 2, True))
            End If

            If dPer_Margem > 0 Then
                decBas = (((dVlrLiquido / iQtd) * dPer_Margem) / 100) * iQtd
                Return CDec(objAUX.FormatDec(CStr(decBas), 2, True))
            End If

            ' The commission is reduced by the discount percentage; e.g. net 200, 4 units, 5%
            ' commission, 10% discount: 10 − 10 × 10 / 100 = 9.00.
            If dPer_Desconto > 0 Then
                decBas = (((dVlrLiquido / iQtd) * dPer_Comissao) / 100) * iQtd - (((((dVlrLiquido / iQtd) * dPer_Comissao) / 100) * iQtd) * dPer_Desconto) / 100
                Return CDec(objAUX.FormatDec(CStr(decBas), 2, True))
            End If
            ' Plain commission when no earlier rule applied; with the same numbers this gives
            ' 10.00.
            decBas = (((dVlrLiquido / iQtd) * dPer_Comissao) / 100) * iQtd
            Return CDec(objAUX.FormatDec(CStr(decBas), 2, True))

        Catch ex As Exception
            Throw New Exception("CalculaComissao - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Connects to the central web database, looks up the project for a contract, and copies its
    ''' database host, name, user and password into strDados.
    ''' </summary>
    Public Shared Function ConectarWeb(ByVal sContrato As String, ByRef strDados As Banco) As Boolean

        Dim objBuscaConsultora As Boolean = False
        Dim objAdoSeven As New GenericSql
        Dim objDTB As New DataTable
        Dim sIP As String = String.Empty
        Dim objCmd As New GenericCommand
        Try
            ' A blank or whitespace-only contract stops before any connection attempt.
            If Trim(sContrato) = String.Empty Then
                MessageBox.Show("Não Foi Possível Conectar ao Banco de Dados, Informe Número de Contrato !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            sIP = "203.0.113.10"
            ' Records the server address in online.ini in the current directory through objINI.
            objINI.VarInis("Contrato", "IP", sIP, CurDir() & "\online.ini", "RW")


            ' The connection is stored in the shared GenericCommand.GenericConnection, so it
            ' outlives this call.
            objBuscaConsultora = objAdoSeven.GenericConnect(GenericCommand.GenericConnection, sIP, CInt("1433"), "LOJAWEB", "<PASSWORD>", "LOJAWEB", 0, True)


            If objBuscaConsultora Then
                objCmd.Connection = GenericCommand.GenericConnection
                objCmd.CommandText = StringConexao.SelectProjeto(sContrato)
                If objAdoSeven.GenericReadSql(objDTB, objCmd, "Projeto", Nothing, True) AndAlso objDTB.Rows.Count > 0 Then
                    ' Only the first project row is used; the master user and password receive the
                    ' same values as the regular ones.
                    With objDTB.Rows(0)
                        strDados.sIp = .Item("BD_HOST_REMOTO").ToString()
                        strDados.sBanco = .Item("BD_BANCO").ToString()
                        strDados.sSenha = .Item("BD_PASSWORD").ToString()
                        strDados.sUsuario = .Item("BD_USER").ToString()

                        strDados.sUserMaster = .Item("BD_USER").ToString()
                        strDados.sSenhaMaster = .Item("BD_PASSWORD").ToString()
                    End With
                    Return True
                End If
                ' With no project row the result is False; a failed connection falls out of the
                ' Try, and the function returns its default False.
                Return False
            End If
        Catch ex As Exception
            ' Unlike the other methods here, errors are shown to the user and reported as False
            ' instead of being thrown.
            MessageBox.Show(ex.Message, "Erro ConectarBase", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            objAUX.Debug("Finalizando ConectarWEB", "P", False)
        End Try

    End Function


    ''' <summary>
    ''' Returns every TB_CONFIGURACAO row of one section for the store, type, current sUser and
    ''' terminal, as a DataTable.
    ''' </summary>
    Public Shared Function ConfiguracaoSecao(ByVal wTela As IWin32Window, ByVal sSecao As String, ByVal eTipoIni As ConfiguracaoEnum, ByVal sTerminal As String, ByVal sCodLoja As String, ByVal tpConexao As Auxiliar.TipoConexao) As DataTable
        Dim objConfig As DataTable = Nothing
        Dim objAdoSeven As New ADOSeven.GenericSql
        Dim tpServer As New Util.Server
        Dim objCMD As New Conexao.GenericCommand
        Dim cn As New SqlClient.SqlConnection
        Dim bVer As Boolean = Nothing
        Dim sTXT As String = New String("")
        Dim sDet As String = New String("")
        Try
            objConfig = New DataTable

            ' The terminal filter applies only to SeteShop settings; for other types an empty
            ' terminal is sent.
            If eTipoIni <> ConfiguracaoEnum.SeteShop Then
                sTerminal = String.Empty
            End If

            ' A failed connection is turned into an exception naming the online or local base.
            bVer = VerDadosInicial(wTela, tpServer, cn, False, False, sCodLoja, False, False, False, tpConexao, False)
            sTXT &= "executa : " & CStr(bVer)
            If Not bVer Then
                sTXT = "Não Foi Possivel Conectar na Base "
                If tpConexao = Auxiliar.TipoConexao.Online Then
                    sTXT &= " Online."
                Else
                    sTXT &= "Local."
                End If
                Throw New Exception("Erro Configuracao - " & vbCrLf & sTXT)
            End If


            With objCMD
                .Connection = cn
                .CommandText = StringConexao.ConfiguracaoSecao
                With .Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@DSCSECAO", sSecao.ToUpper)
                    .AddWithValue("@FLGTIPO", CInt(eTipoIni))
                    .AddWithValue("@CODUSUARIOSISTEMA", sUser)
                    .AddWithValue("@CODTERMINAL", sTerminal)
                End With
                ' The read result is ignored, so a query that finds nothing returns an empty
                ' table.
                objAdoSeven.GenericReadSql(objConfig, objCMD, "TB_CONFIGURACAO", Nothing, True)

            End With

            Return objConfig

        Catch ex As ThreadAbortException
            ' On thread abort, the table is returned as filled so far.
            Return objConfig
        Catch ex As Exception
            Throw New Exception("Erro Configuracao (exception)- " & vbCrLf & sDet & vbCrLf & ex.Message)
        Finally
            ' Runs on every exit path, so the connection opened by VerDadosInicial is closed even
            ' after an error.
            With objAdoSeven
                .GenericDisconnect(cn)
            End With
        End Try

    End Function

    ''' <summary>A setting of the program's own (the F10 settings), read into sValor as Configuracao reads it.</summary>
    Public Shared Sub ConfiguracaoF10(ByVal wTela As IWin32Window, ByVal sSecao As String, ByVal sChave As String, ByRef sValor As String)
        Configuracao(wTela, sSecao, sChave, sValor)
    End Sub

    ''' <summary>
    ''' Reads or writes one setting, chosen by sTipo. On read, sValorDefault is replaced by the
    ''' stored value; when nothing is read, it keeps its trimmed default.
    ''' </summary>
    Public Shared Sub Configuracao(ByVal wTela As IWin32Window, ByVal sSecao As String, ByVal sChave As String, ByRef sValorDefault As String, Optional ByVal eTipoIni As ConfiguracaoEnum = ConfiguracaoEnum.Apotheke, Optional ByVal sTerminal As String = "", Optional ByVal sCodLoja As String = "", Optional ByVal tpConexao As Auxiliar.TipoConexao = Auxiliar.TipoConexao.Local, Optional ByVal sTipo As String = "R")
        Dim objConfig As New DataTable
        Dim objAdoSeven As New ADOSeven.GenericSql
        Dim tpServer As New Util.Server
        Dim objCMD As New Conexao.GenericCommand
        Dim cn As New SqlClient.SqlConnection
        Dim bREAD As Boolean = Nothing
        Dim bWRITE As Boolean = Nothing
        Dim bVer As Boolean = Nothing
        Dim bExecuta As Boolean = Nothing
        Dim sConn As String = New String("")
        Dim sTXT As String = New String("")
        Dim sDet As String = New String("")
        Try
            bREAD = False
            bWRITE = False

            ' Only the first two characters count, case-insensitively; e.g. "rw" sets both flags,
            ' "WRX" is cut to "WR" and also sets both, and "X" sets neither, so nothing is done.
            sTipo = sTipo.ToUpper
            If sTipo.Length > 2 Then
                sTipo = sTipo.Substring(0, 2)
            End If

            For i As Integer = 0 To sTipo.Length - 1
                If sTipo.Substring(i, 1) = "R" Then
                    bREAD = True
                ElseIf sTipo.Substring(i, 1) = "W" Then
                    bWRITE = True
                End If
            Next

            ' A Nothing default becomes empty, so the trim and the @DSCVALOR parameter always get
            ' a string.
            If sValorDefault Is Nothing Then
                sValorDefault = String.Empty
            End If
            sValorDefault = sValorDefault.Trim

            If eTipoIni <> ConfiguracaoEnum.SeteShop Then
                sTerminal = String.Empty
            End If

            bVer = VerDadosInicial(wTela, tpServer, cn, False, False, sConn, False, False, False, tpConexao, False)
            bExecuta = bVer
            ' Without an explicit store, sConn as it stands after VerDadosInicial is used as the
            ' store code.
            If sCodLoja = String.Empty Then
                sCodLoja = sConn
            End If
            sTXT &= "executa : " & CStr(bExecuta)

            If bExecuta Then
                With objCMD
                    .Connection = cn
                    .CommandText = StringConexao.Configuracao
                    With .Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", sCodLoja)
                        .AddWithValue("@DSCSECAO", sSecao.ToUpper)
                        .AddWithValue("@DSCCHAVE", sChave.ToUpper)
                        .AddWithValue("@FLGTIPO", CInt(eTipoIni))
                        .AddWithValue("@CODUSUARIOSISTEMA", sUser)
                        ' The default value travels with the query so the same parameter set can
                        ' be reused for UpdateConfiguracao.
                        .AddWithValue("@DSCVALOR", sValorDefault)
                        .AddWithValue("@CODTERMINAL", sTerminal)
                    End With
                    If objAdoSeven.GenericReadSql(objConfig, objCMD, "TB_CONFIGURACAO", Nothing, True) AndAlso objConfig.Rows.Count > 0 Then
                        ' When a row exists, "W" alone overwrites it with the default, while "R"
                        ' or "RW" only reads it. E.g. "RW" with an existing row returns the stored
                        ' value and does not write.
                        If bWRITE AndAlso Not bREAD Then
                            'update
                            .CommandText = StringConexao.UpdateConfiguracao
                            objAdoSeven.GenericExecSqlNonQuery(objCMD, False, False, True, True)
                        ElseIf bREAD Then
                            sValorDefault = objConfig.Rows(0).Item("DSC_VALOR").ToString.Trim
                        End If
                    Else
                        ' When no row exists, "W" or "RW" writes the default, so "RW" acts as
                        ' read-or-create; read-only leaves sValorDefault as given.
                        If bWRITE Then
                            'Update
                            .CommandText = StringConexao.UpdateConfiguracao
                            objAdoSeven.GenericExecSqlNonQuery(objCMD, False, False, True, True)
                        End If
                    End If

                End With
            Else
                sTXT = "Não Foi Possivel Conectar na Base "
                If tpConexao = Auxiliar.TipoConexao.Online Then
                    sTXT &= " Online."
                Else
                    sTXT &= "Local."
                End If
                Throw New Exception("Erro Configuracao - " & vbCrLf & sTXT)
            End If

            Exit Sub
        Catch ex As ThreadAbortException

        Catch ex As Exception
            Throw New Exception("Erro Configuracao (exception)- " & vbCrLf & sDet & vbCrLf & ex.Message)
        Finally
            With objAdoSeven
                .GenericDisconnect(cn)
            End With
        End Try

    End Sub

#End Region

#Region "Controlar Execução"
    ''' <summary>
    ''' Requests the execution token for a method of the current store and returns it when the
    ''' database reports this caller as holder; otherwise returns an empty string and puts the
    ''' current holder in sControleEmUso.
    ''' </summary>
    Public Shared Function ControlarExecucaoAutorizado(ByVal enumCodMetodo As ControlarExecucao, ByVal sDscMetodo As String, ByVal iTimeOut As Integer, Optional ByRef sControleEmUso As String = "", Optional ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliar.TipoConexao.LocalSqlServer) As String

        Dim objCmd As New Conexao.GenericCommand
        Dim objAdoSeven As New Conexao.ADOSeven.GenericSql
        Dim tpServer As New Util.Server
        Dim objDTBusca As New DataTable

        Dim sContr As String = ""

        sControleEmUso = ""

        Try

            ' The shared sCodLoja and sUser are written back trimmed; an empty store returns an
            ' empty string without touching the database.
            sCodLoja = (sCodLoja + "").Trim
            sUser = (sUser + "").Trim
            If sCodLoja = "" Then Return sContr

            If VerDadosInicial(Nothing, tpServer, objCmd.Connection, False, False, sCodLoja, False, False, False, tpConexao, False) Then
                sDscMetodo = (sDscMetodo + "").Trim
                If sDscMetodo = "" Then sDscMetodo = "Metodo " & enumCodMetodo.ToString

                ' The token is the user, or the process id when there is no user, joined to the
                ' computer name, e.g. "USR01|PC01"; the caller must keep it to release the method
                ' later.
                Dim sFlgControle As String = sUser
                If sFlgControle = "" Then sFlgControle = Process.GetCurrentProcess.Id.ToString

                sFlgControle = sFlgControle & "|" & (SystemInformation.ComputerName + "").Trim

                ' Timeouts below 3 are raised to 3 before being sent to the script.
                If iTimeOut < 3 Then iTimeOut = 3

                objCmd.CommandText = StringConexao.ScriptControlaExecucaoMetodoAutorizar
                objCmd.Parameters.Clear()
                objCmd.Parameters.AddWithValue("codloja", sCodLoja)
                objCmd.Parameters.AddWithValue("codmetodo", CInt(enumCodMetodo))
                objCmd.Parameters.AddWithValue("dscmetodo", sDscMetodo)
                objCmd.Parameters.AddWithValue("flgcontrole", sFlgControle)
                objCmd.Parameters.AddWithValue("numtimeout", iTimeOut)
                If objAdoSeven.GenericReadSql(objDTBusca, objCmd, "TB_CONTROLE_EXECUTAR", Nothing, True) AndAlso objDTBusca.Rows.Count > 0 Then
                    ' Ownership is decided by comparing the token the script returns with the one
                    ' just built.
                    If objDTBusca.Rows(0).Item("flg_controle").ToString.Trim = sFlgControle Then
                        sContr = sFlgControle
                    Else
                        sControleEmUso = objDTBusca.Rows(0).Item("flg_controle").ToString.Trim
                    End If
                End If

            End If

        Catch ex As Exception
            sContr = ""
            Throw New Exception("ControleExecutarAutorizado: " & vbCrLf & ex.Message)
        End Try

        Return sContr

    End Function

    ''' <summary>
    ''' Releases a method held under the given token for the current store; the token should be the
    ''' one ControlarExecucaoAutorizado returned.
    ''' </summary>
    Public Shared Sub ControlarExecucaoLiberado(ByVal enumCodMetodo As ControlarExecucao, ByVal sFlgControle As String, Optional ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliar.TipoConexao.LocalSqlServer)

        Dim objCmd As New Conexao.GenericCommand
        Dim objAdoSeven As New Conexao.ADOSeven.GenericSql
        Dim tpServer As New Util.Server
        Dim objDTBusca As New DataTable

        ' An empty store or token does nothing, and any failure is swallowed, so a release never
        ' throws to the caller.
        Try

            sCodLoja = (sCodLoja + "").Trim
            sFlgControle = (sFlgControle + "").Trim

            If sCodLoja = "" Then Exit Sub
            If sFlgControle = "" Then Exit Sub

            If VerDadosInicial(Nothing, tpServer, objCmd.Connection, False, False, sCodLoja, False, False, False, tpConexao, False) Then
                objCmd.CommandText = StringConexao.UpdateControlaExecucaoMetodoLiberado
                objCmd.Parameters.Clear()
                objCmd.Parameters.AddWithValue("codloja", sCodLoja)
                objCmd.Parameters.AddWithValue("codmetodo", CInt(enumCodMetodo))
                objCmd.Parameters.AddWithValue("flgcontrole", sFlgControle)
                objAdoSeven.GenericExecSqlNonQuery(objCmd, False, False, False, True)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the timeout-release script for a method of the current store without any token, so it
    ''' does not depend on who holds the method.
    ''' </summary>
    Public Shared Sub ControlarExecucaoLiberadoIfTimeOut(ByVal enumCodMetodo As ControlarExecucao, Optional ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliar.TipoConexao.LocalSqlServer)

        Dim objCmd As New Conexao.GenericCommand
        Dim objAdoSeven As New Conexao.ADOSeven.GenericSql
        Dim tpServer As New Util.Server
        Dim objDTBusca As New DataTable

        Try

            sCodLoja = (sCodLoja + "").Trim

            If sCodLoja = "" Then Exit Sub

            ' As with the normal release, connection or script failures are swallowed.
            If VerDadosInicial(Nothing, tpServer, objCmd.Connection, False, False, sCodLoja, False, False, False, tpConexao, False) Then
                objCmd.CommandText = StringConexao.UpdateControlaExecucaoMetodoLiberadoIfTimeOut
                objCmd.Parameters.Clear()
                objCmd.Parameters.AddWithValue("codloja", sCodLoja)
                objCmd.Parameters.AddWithValue("codmetodo", CInt(enumCodMetodo))
                objAdoSeven.GenericExecSqlNonQuery(objCmd, False, False, False, True)
            End If

        Catch ex As Exception

        End Try

    End Sub


#End Region


    ''' <summary>
    ''' Converts in one of two directions chosen by sTipo: "A" reads the file at sArquivo and
    ''' returns its Base64 text, and "B" decodes the Base64 text in sArquivo into an Image.
    ''' </summary>
    Public Shared Function ConvertFoto(ByVal sTipo As String, ByVal sArquivo As String) As Object
        Try
            Dim bytes() As Byte
            Select Case sTipo
                Case "A"
                    bytes = File.ReadAllBytes(sArquivo)
                    Return Convert.ToBase64String(bytes)

                Case "B"
                    bytes = Convert.FromBase64String(sArquivo)
                    ' The MemoryStream is not disposed, because Image.FromStream needs its stream
                    ' to stay open for the life of the image.
                    Return Drawing.Image.FromStream(New MemoryStream(bytes))

            End Select

        Catch ex As Exception
            Throw New Exception("ConverFoto" & vbCrLf & ex.Message)
        End Try
        ' Any other sTipo, including lower-case letters, returns Nothing.
        Return Nothing
    End Function
End Class
