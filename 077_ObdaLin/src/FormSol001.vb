' Copies several lookup tables and per-user access rights from an online SQL Server into local
' storage, and keeps a tray-style window for progress messages. Every Atu* method uses the same
' pattern on the shared _oComandoOnline: it sets CommandText from CommandSql, adds a last-change
' date filter or strips it for a full load, and reads into a DataTable through
' _oAdo.GenericReadSql. Each row whose required columns are not DBNull becomes a ClassEstrutura
' object that is passed to the matching ClassLocal.Verifica* call. Progress and errors are
' appended to the caller's ByRef sLinha log and shown through Mensagem. Because the command object
' is shared, these methods must run one after another.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Threading
Imports System.Security.Cryptography

Imports Conexao
Imports Auxiliares
Imports Almevik
Imports Alerta


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormSol001
    Inherits System.Windows.Forms.Form

#Region " Variaveis "

    ''' <summary>
    ''' One command object shared by every read in this form. Each method overwrites CommandText,
    ''' and the paths that add parameters clear the collection first, because the command still
    ''' holds whatever the previous call left in it.
    ''' </summary>
    Private _oComandoOnline As New Conexao.GenericCommand
    ''' <summary>
    ''' Runs every server read; a method processes rows only when GenericReadSql returns True and
    ''' the table has at least one row.
    ''' </summary>
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _sMaquina As New String(String.Empty)
    Private _sVersao As New String(String.Empty)
    Private _sDtPrdest As New String(String.Empty)
    ''' <summary>
    ''' Date-to-string converter used by Agenda for both the server time and the billing date.
    ''' </summary>
    Private _oData As New Data

    Private _bFechar As Boolean
    Private _bSair As Boolean
    Private _bQui As Boolean

    Private _bOnline As Boolean
    Private _bFechamento As Boolean
    Private _bMesmoBco As Boolean
    Private _bVerifica As Boolean

    Private _oLogin As New Conexao.FormLogSql
    ''' <summary>
    ''' Building a Thread only binds its entry point; nothing runs until Start is called on it.
    ''' </summary>
    Private _thGeral As New Thread(AddressOf Geral)
    Private _thVerifica As New Thread(AddressOf Verificar)
    Private _theCommerce As Thread = Nothing
    Private _thIntegracoes As Thread = Nothing

    Private _oeCommerce As clseCommerce.eCommerce = Nothing
    Private _oIntegracoes As Integracao.ClassIntegracoes

    Private _strGeral As New Util.Server
    Private _dateAtuAlt As New Date

    Private _bSenha As Boolean = True

    Private _sMsg As New Auxiliares.FrmShowAlert

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents IxrovelProNotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents AvisoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FechamentoTimer As System.Windows.Forms.Timer
    Friend WithEvents TransfLabel As System.Windows.Forms.Label
    Friend WithEvents DbfLabel As System.Windows.Forms.Label
    Friend WithEvents LabelOutros As System.Windows.Forms.Label

#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control field such as Timer1 or AvisoTextBox is
    ''' touched.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

#Region " Timer 1 "

    Private Sub AvisoTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Try

            If e.Button = Windows.Forms.MouseButtons.Right Then
                e = Nothing
            End If

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region " Form "

    Private Sub FormSol001_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        ' In this method and every one below, a ThreadAbortException gets its own empty Catch so
        ' the generic handler never turns it into a message or a wrapped exception; the runtime
        ' raises it again when the Catch block ends.
        Try

            ' Minimizing hides the form completely, so it leaves the taskbar; the notify-icon
            ' double-click handler below brings it back.
            If WindowState = FormWindowState.Minimized Then
                Me.Hide()
            End If

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            Mensagem("FormSol001_SizeChange" & vbNewLine & ex.Message, True, False)

        End Try

    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Try

            If e.Button = Windows.Forms.MouseButtons.Left Then

                ' Visible is set before WindowState so the form is shown again before leaving the
                ' minimized state.
                Me.Visible = True
                WindowState = FormWindowState.Normal
                ' TopMost is turned on for 10 ms and then off, which pulls the window in front of
                ' others without pinning it above them. The sleep blocks the UI thread for that
                ' time.
                TopMost = True
                Thread.Sleep(10)
                TopMost = False

            End If

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            Mensagem("NotifyIcon_MouseDoubleClick" & vbNewLine & ex.Message, True, False)

        End Try

    End Sub

#End Region

#Region " Agenda "

    ''' <summary>
    ''' Stores two values in the offline general configuration under section "Agenda": the server's
    ''' current time as key "Preco" and the company billing date as key "Data". Nothing is written
    ''' and no message is shown if the query fails or returns no row.
    ''' </summary>
    Private Sub Agenda()

        Dim dtTable As New DataTable
        Dim sData As New String(String.Empty)

        Try

            ' The server clock is queried on purpose, so the stored value does not depend on this
            ' machine's clock.
            _oComandoOnline.CommandText = "SELECT GETDATE() DATA "

            If _oAdo.GenericReadSql(dtTable, _oComandoOnline, "Agenda", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then

                sData = _oData.DToST(dtTable.Rows(0)("Data"), False)
                ProPublicas.Configuracao(Me, "Agenda", "Preco", sData, ProPublicas.ConfiguracaoEnum.cfgGeral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Offline, "W")

                ' Unlike the line above, this value comes from the company row already held in
                ' Publicas.drEmpresa, not from the query.
                sData = _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO"))
                ProPublicas.Configuracao(Me, "Agenda", "Data", sData, ProPublicas.ConfiguracaoEnum.cfgGeral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Offline, "W")

                Mensagem("Agenda Atualizada", True, False)

            End If

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            ' The exception is rebuilt with the method name before the original message, so
            ' callers see which step failed.
            Throw New Exception("Agenda" & vbNewLine & ex.Message)

        End Try

    End Sub

#End Region

#Region " AtuAcessos "

    ''' <summary>
    ''' Replaces the local access rights of one user in store ProPublicas.sCodLoja with the rows
    ''' read from the server. It returns True when nothing is read or when the loop finishes. It
    ''' stays False if the loop is cut short by a thread abort, and other errors are rethrown
    ''' instead of returned.
    ''' </summary>
    Private Function AtuAcessos(sCodUser As String) As Boolean

        Dim dtTable As New DataTable
        Dim oClass As New ClassEstrutura.TB_ACESSOS

        Try

            AtuAcessos = True

            With _oComandoOnline

                ' The query is filtered by both store and user, so only that user's rights in this
                ' store are fetched.
                .CommandText = CommandSql.DbAccess

                With .Parameters

                    .Clear()

                    .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                    .AddWithValue("@CODUSUARIOSISTEMA", sCodUser)

                End With

            End With

            ' The server is read before the local rights are deleted, so a failed read leaves them
            ' as they were. A user with no rows on the server ends up with no local rights.
            Dim bLido As Boolean = _oAdo.GenericReadSql(dtTable, _oComandoOnline, "TB_ACESSOS", Nothing, True)

            ClassLocal.DeletaAcessos(ProPublicas.sCodLoja, sCodUser)

            If bLido AndAlso dtTable.Rows.Count > 0 Then

                ' False marks the window between the local delete and the end of the rebuild.
                AtuAcessos = False

                For i As Integer = 0 To dtTable.Rows.Count - 1

                    Mensagem("Usuario " & sCodUser & " AtuAcesso " & (i + 1).ToString & " De " & dtTable.Rows.Count.ToString, False, False)

                    ' Every tenth row (i = 0, 10, 20, …) pauses 10 ms and pumps the message queue
                    ' so the window keeps repainting. With 25 rows, this happens three times.
                    If i Mod 10 = 0 Then
                        Thread.Sleep(10)
                        Application.DoEvents()
                    End If

                    With dtTable.Rows(i)

                        oClass = New ClassEstrutura.TB_ACESSOS

                        ' A row with any of these four columns null is skipped silently and is not
                        ' recreated locally.
                        If Not .Item("COD_USUARIO_SISTEMA") Is DBNull.Value AndAlso _
                           Not .Item("ID_MODULO") Is DBNull.Value AndAlso _
                           Not .Item("COD_LOJA") Is DBNull.Value AndAlso _
                           Not .Item("ACESSO_TOTAL") Is DBNull.Value Then

                            oClass.sCOD_USUARIO_SISTEMA = .Item("COD_USUARIO_SISTEMA")
                            oClass.sID_MODULO = .Item("ID_MODULO")
                            oClass.sCOD_LOJA = .Item("COD_LOJA")
                            oClass.sACESSO_TOTAL = .Item("ACESSO_TOTAL")

                            ' Unlike the Verifica* calls in the table methods, this result is not
                            ' checked, so one failed row does not stop the loop.
                            ClassLocal.VerificaAcesso(oClass)

                        End If

                    End With

                Next

                AtuAcessos = True

            End If

        Catch tex As Threading.ThreadAbortException

        Catch ex As Exception

            Throw New Exception("Erro AtuAcessos" & vbNewLine & ex.Message)

        End Try

    End Function

#End Region

#Region " AtuAcomp "

    ''' <summary>
    ''' Syncs TB_ACOMP_PRODUTO. When sDtOnline holds a date, only rows changed since then are read;
    ''' when it is empty, the whole table is read. It returns False only when ClassLocal rejects a
    ''' row, and True when the read fails, is empty, or completes.
    ''' </summary>
    Private Function AtuAcomp(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dtTable As New DataTable
        Dim oClass As New ClassEstrutura.TB_ACOMP_PRODUTO

        Try

            AtuAcomp = False

            Mensagem("Acompanhamento", False, False)

            ' VerOn receives the shared command before any SQL is set on it here.
            VerOn(_oComandoOnline, False)

            _oComandoOnline.CommandText = CommandSql.Acomp_Produto

            ' In incremental mode the parameter list is rebuilt with only @DTAULTALTERACAO.
            If sDtOnline <> String.Empty Then

                With _oComandoOnline.Parameters

                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)

                End With

            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then

                ' In full mode the text is cut just before the first "WHERE", found
                ' case-insensitively. For example, "SELECT * FROM T WHERE DTA >= @D" becomes
                ' "SELECT * FROM T ", so the date parameter is no longer referenced. Anything
                ' after WHERE, such as an ORDER BY, is dropped too.
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))

            End If

            If _oAdo.GenericReadSql(dtTable, _oComandoOnline, "ACOMP_PRODUTO", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then

                ' Only non-empty reads add a count line to the log; an empty or failed read adds
                ' nothing.
                sLinha += "Dado(s) Encontrado(s) " & dtTable.Rows.Count & "." & vbNewLine

                For i As Integer = 0 To dtTable.Rows.Count - 1

                    Mensagem("Acompanhamento " & (i + 1).ToString & " De " & dtTable.Rows.Count.ToString, False, False)

                    With dtTable.Rows(i)

                        oClass = New ClassEstrutura.TB_ACOMP_PRODUTO

                        ' DSC_ACOMP_PRODUTO is not among the required columns; a null description
                        ' becomes an empty string through DBNull.ToString.
                        If Not .Item("COD_ACOMP_PRODUTO") Is DBNull.Value AndAlso _
                           Not .Item("FLAG_ACOMP") Is DBNull.Value AndAlso _
                           Not .Item("COD_GRUPO_PRODUTO") Is DBNull.Value Then

                            oClass.sCOD_ACOMP_PRODUTO = .Item("COD_ACOMP_PRODUTO")
                            oClass.sDSC_ACOMP_PRODUTO = .Item("DSC_ACOMP_PRODUTO").ToString()
                            oClass.sFLAG_ACOMP = .Item("FLAG_ACOMP")
                            oClass.sCOD_GRUPO_PRODUTO = .Item("COD_GRUPO_PRODUTO")

                            ' The first row ClassLocal rejects stops the whole table and returns
                            ' False. Rows stored before it stay stored, and the rows after it are
                            ' not attempted.
                            If Not ClassLocal.VerificaAcomProd(oClass) Then

                                sLinha += "Verifica TB_ACOMP_PRODUTO ERRO" & vbNewLine
                                Exit Function

                            End If

                        End If

                    End With

                Next

            End If

            AtuAcomp = True

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            ' sLinha is ByRef, so the error text reaches the caller's log before the exception is
            ' rethrown.
            sLinha += "ERRO AtuAcomp: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuAcomp" & vbNewLine & ex.Message)

        End Try

    End Function

#End Region

#Region " AtuApresentacao "

    ''' <summary>
    ''' Same incremental-or-full sync as AtuAcomp, for TB_APRESENTACAO, with COD_APRESENTACAO and
    ''' COD_GRUPO_PRODUTO as the required columns.
    ''' </summary>
    Private Function AtuApresentacao(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dtTable As New DataTable
        Dim oClass As New ClassEstrutura.TB_APRESENTACAO

        Try

            AtuApresentacao = False

            Mensagem("Apresentacao", False, False)

            VerOn(_oComandoOnline, False)

            _oComandoOnline.CommandText = CommandSql.Apresentacao_Produto

            If sDtOnline <> String.Empty Then

                With _oComandoOnline.Parameters

                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)

                End With

            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then

                ' A full load strips everything from the first WHERE onward, as in AtuAcomp.
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))

            End If

            If _oAdo.GenericReadSql(dtTable, _oComandoOnline, "TB_APRESENTACAO", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then

                sLinha += "Dado(s) Encontrado(s) " & dtTable.Rows.Count & "." & vbNewLine

                For i As Integer = 0 To dtTable.Rows.Count - 1

                    Mensagem("Apresentação " & (i + 1).ToString & " De " & dtTable.Rows.Count.ToString, False, False)

                    With dtTable.Rows(i)

                        oClass = New ClassEstrutura.TB_APRESENTACAO

                        If Not .Item("COD_APRESENTACAO") Is DBNull.Value AndAlso _
                           Not .Item("COD_GRUPO_PRODUTO") Is DBNull.Value Then

                            oClass.sCOD_APRESENTACAO = .Item("COD_APRESENTACAO")
                            oClass.sDSC_APRESENTACAO = .Item("DSC_APRESENTACAO").ToString
                            oClass.sCOD_GRUPO_PRODUTO = .Item("COD_GRUPO_PRODUTO")


                            ' A rejected row ends the method with False and leaves the rest of the
                            ' table unprocessed.
                            If Not ClassLocal.VerificaApres(oClass) Then

                                sLinha += "Verifica TB_APRESENTACAO ERRO" & vbNewLine
                                Exit Function

                            End If

                        End If

                    End With

                Next

            End If

            AtuApresentacao = True

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            sLinha += "ERRO AtuApresentacao: " & vbNewLine & ex.Message & vbNewLine

            Throw New Exception("Erro AtuApresentacao" & vbNewLine & ex.Message)

        End Try

    End Function

#End Region

#Region " AtuArquivoMagnetico "

    Private Function AtuArquivoMagnetico(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dtTable As New DataTable
        Dim oClass As New ClassEstrutura.TB_ARQUIVO_MAGNETICO

        Try

            AtuArquivoMagnetico = False

            Mensagem("Arquivo Magnético", False, False)

            VerOn(_oComandoOnline, False)

            _oComandoOnline.CommandText = CommandSql.Arquivo_Magnetico

            ' The collection is cleared unconditionally here because @CODLOJA is needed in both
            ' modes.
            With _oComandoOnline.Parameters

                .Clear()
                .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)

                If sDtOnline <> String.Empty Then
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)
                Else
                    ' A full load removes only the date condition, by exact, case-sensitive text
                    ' match, so the store condition survives. If the SQL text differs even in
                    ' spacing, nothing is removed and @DTAULTALTERACAO stays referenced without a
                    ' value.
                    _oComandoOnline.CommandText = _oComandoOnline.CommandText.Replace("AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO", "")
                End If

            End With

            If _oAdo.GenericReadSql(dtTable, _oComandoOnline, "TB_ARQUIVO_MAGNETICO", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then

                sLinha += "Dado(s) Encontrado(s) " & dtTable.Rows.Count & "." & vbNewLine

                For i As Integer = 0 To dtTable.Rows.Count - 1

                    Mensagem("Arquivo Magnético " & (i + 1).ToString & " De " & dtTable.Rows.Count.ToString, False, False)

                    With dtTable.Rows(i)

                        oClass = New ClassEstrutura.TB_ARQUIVO_MAGNETICO

                        If Not .Item("COD_ARQUIVO_MAGNETICO") Is DBNull.Value AndAlso _
                           Not .Item("COD_LOJA") Is DBNull.Value Then

                            oClass.sCOD_ARQUIVO_MAGNETICO = .Item("COD_ARQUIVO_MAGNETICO")
                            oClass.sDSC_ARQUIVO_MAGNETICO = .Item("DSC_ARQUIVO_MAGNETICO").ToString
                            ' Description and status may be null on the server and are stored as
                            ' empty strings.
                            oClass.sSTATUS_ARQUIVO_MAGNETICO = .Item("STATUS_ARQUIVO_MAGNETICO").ToString
                            oClass.sCOD_LOJA = .Item("COD_LOJA")

                            ' The first rejected row stops the method and returns False, as in the
                            ' other table methods.
                            If Not ClassLocal.VerificaArqMag(oClass) Then

                                sLinha += "Verifica TB_ARQUIVO_MAGNETICO ERRO" & vbNewLine
                                Exit Function

                            End If

                        End If

                    End With

                Next

            End If

            AtuArquivoMagnetico = True

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            sLinha += "ERRO AtuArquivoMagnetico: " & vbNewLine & ex.Message & vbNewLine

            Throw New Exception("Erro AtuArquivoMagnetico" & vbNewLine & ex.Message)

        End Try

    End Function

#End Region

#Region " AtuAtributo1 "

    ''' <summary>
    ''' Syncs TB_ATRIBUTO_1 with the same date-or-full rule. The code is the only required column,
    ''' and a null description becomes an empty string.
    ''' </summary>
    Private Function AtuAtributo1(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dtTable As New DataTable
        Dim oClass As New ClassEstrutura.TB_ATRIBUTO_1

        Try

            AtuAtributo1 = False

            Mensagem("AtuAtributo1", False, False)

            VerOn(_oComandoOnline, False)

            _oComandoOnline.CommandText = CommandSql.Atributo1_Produto

            If sDtOnline <> String.Empty Then

                With _oComandoOnline.Parameters

                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)

                End With

            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then

                ' A full load cuts the text at the first WHERE, as in AtuAcomp.
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))

            End If

            If _oAdo.GenericReadSql(dtTable, _oComandoOnline, "TB_ATRIBUTO_1", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then

                sLinha += "Dado(s) Encontrado(s) " & dtTable.Rows.Count & "." & vbNewLine

                For i As Integer = 0 To dtTable.Rows.Count - 1

                    Mensagem("Atributo1 " & (i + 1).ToString & " De " & dtTable.Rows.Count.ToString, False, False)

                    With dtTable.Rows(i)

                        oClass = New ClassEstrutura.TB_ATRIBUTO_1

                        If Not .Item("COD_ATRIBUTO_1") Is DBNull.Value Then

                            oClass.sCOD_ATRIBUTO_1 = .Item("COD_ATRIBUTO_1")
                            oClass.sDSC_ATRIBUTO_1 = .Item("DSC_ATRIBUTO_1").ToString

                            ' A rejection returns False after logging, leaving later rows
                            ' unprocessed.
                            If Not ClassLocal.VerificaAtrib1(oClass) Then

                                sLinha += "Verifica TB_ATRIBUTO_1 ERRO" & vbNewLine
                                Exit Function

                            End If

                        End If

                    End With

                Next

            End If

            AtuAtributo1 = True

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            sLinha += "ERRO AtuAtributo1: " & vbNewLine & ex.Message & vbNewLine
            Throw New Exception("Erro AtuAtributo1" & vbNewLine & ex.Message)

        End Try

    End Function

#End Region

#Region " AtuAtributo2 "

    ''' <summary>
    ''' Syncs TB_ATRIBUTO_2 like AtuAtributo1. It shows no heading message first, so the status
    ''' keeps the previous step's text until the first row's progress message replaces it.
    ''' </summary>
    Private Function AtuAtributo2(ByRef sLinha As String, ByVal sDtOnline As String) As Boolean

        Dim dtTable As New DataTable
        Dim oClass As New ClassEstrutura.TB_ATRIBUTO_2

        Try

            AtuAtributo2 = False

            VerOn(_oComandoOnline, False)

            _oComandoOnline.CommandText = CommandSql.Atributo2_produto

            If sDtOnline <> String.Empty Then

                With _oComandoOnline.Parameters

                    .Clear()
                    .AddWithValue("@DTAULTALTERACAO", sDtOnline)

                End With

            ElseIf _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE") >= 0 Then

                ' A full load cuts the text at the first WHERE, as in the other table methods.
                _oComandoOnline.CommandText = _oComandoOnline.CommandText.Substring(0, _oComandoOnline.CommandText.ToUpper.IndexOf("WHERE"))

            End If

            If _oAdo.GenericReadSql(dtTable, _oComandoOnline, "TB_ATRIBUTO_2", Nothing, True) AndAlso dtTable.Rows.Count > 0 Then

                sLinha += "Dado(s) Encontrado(s) " & dtTable.Rows.Count & "." & vbNewLine

                For i As Integer = 0 To dtTable.Rows.Count - 1

                    Mensagem("Atributo2 " & (i + 1).ToString & " De " & dtTable.Rows.Count.ToString, False, False)

                    With dtTable.Rows(i)

                        oClass = New ClassEstrutura.TB_ATRIBUTO_2

                        If Not .Item("COD_ATRIBUTO_2") Is DBNull.Value Then

                            oClass.sCOD_ATRIBUTO_2 = .Item("COD_ATRIBUTO_2")
                            oClass.sDSC_ATRIBUTO_2 = .Item("DSC_ATRIBUTO_2").ToString

                            ' A rejection ends the method with False; rows already passed to
                            ' ClassLocal are not rolled back by this code.
                            If Not ClassLocal.VerificaAtrib2(oClass) Then

                                sLinha += "Verifica TB_ATRIBUTO_2 ERRO" & vbNewLine
                                Exit Function

                            End If

                        End If

                    End With

                Next

            End If

            AtuAtributo2 = True

        Catch tEx As Threading.ThreadAbortException

        Catch ex As Exception

            sLinha += "ERRO AtuAtributo2: " & vbNewLine & ex.Message & vbNewLine

            ' The error is logged into sLinha first, then rethrown with the method name added
            ' before the message.
            Throw New Exception("Erro AtuAtributo2" & vbNewLine & ex.Message)

        End Try

    End Function

#End Region

End Class
