' Holds the configuration strings, flags, connections and worker threads of a form that sends data
' periodically. The methods shown put the database configuration dialog behind a login check,
' restore the window from the tray icon, merge product curve values into a DataTable, remove
' per-till keys from web.cfg, and insert products when the web flag is "N". From the menu, control
' runs through StopThreads(True), then Autorizacao, then the dialog, and StopThreads(False) always
' runs at the end. Autorizacao refills the shared fields _strServer, _sWeb and _bFranquia and
' replaces _oLogin on each call. Helper methods rethrow errors with their own name in front, and
' the UI handlers show or log them.
Imports Almevik
Imports Auxiliares
Imports clseCommerce
Imports Conexao
Imports Conexao.Util
Imports Integracao

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

    Private WithEvents DisplayMessage As eCommerce
    Private WithEvents DisplayMessageIntegracoes As ClassIntegracoes
    ''' <summary>
    ''' The string fields start as empty strings, not Nothing, so comparisons and concatenation work
    ''' before any configuration is loaded.
    ''' </summary>
    Dim _sArqEnv As New String(String.Empty)
    Dim _sArqResp As New String(String.Empty)
    Dim _sTimer As New String(String.Empty)
    Dim _sCaminho As New String(String.Empty)
    Dim _sCodLoja As New String(String.Empty)
    Dim _sWeb As New String(String.Empty)
    Dim _sEcommerce As New String(String.Empty)
    Dim _sTipoFide As New String(String.Empty)
    Dim _sTipo As New String(String.Empty)
    Dim _sMaquina As New String(String.Empty)
    Dim _sFIla As New String(String.Empty)
    Dim _bFechamento As Boolean
    Dim _f6Selected As Boolean
    Dim _bUp As Boolean
    Dim _bTravado As Boolean
    Dim _bFranquia As Boolean
    Dim _bDemanda As Boolean
    Dim _bIntegracao As Boolean
    Dim _bFidelidade As Boolean
    Dim _bMesmoBco As Boolean
    Dim _strDados As New ClassEstrutura.Dados
    ''' <summary>
    ''' Stays Nothing until ClassFuncao.PegaDados fills it inside Autorizacao; code that indexes it
    ''' must check it first.
    ''' </summary>
    Dim _strServer() As Util.Server
    Dim _strServerGrava As New Util.Server
    Dim _adoSql As ADOSeven.GenericSql = New ADOSeven.GenericSql
    Dim _oComando As New GenericCommand
    Dim _oComandoGrava As New GenericCommand
    Dim _frmData As New FormDat002
    Dim _strComunic As New ClassEstrutura.Comunicacao
    Dim _strTimer As New strTimer
    Dim _oeCommerce As eCommerce = Nothing
    Dim _oIntegracoes As ClassIntegracoes
    Dim _theCommerce As Threading.Thread = Nothing
    Dim _thIntegracoes As Threading.Thread = Nothing
    ''' <summary>
    ''' Each thread object is built once with a fixed entry point, and a .NET Thread cannot be
    ''' started a second time, so restarting any of these needs a new Thread instance.
    ''' </summary>
    Dim _thEnviaDados As New System.Threading.Thread(AddressOf EnviaArquivo)
    Dim _thEnviaDemanda As New System.Threading.Thread(Sub() CalcDemanda())
    Dim _thEnviaMensal As New System.Threading.Thread(AddressOf Curvas)
    Dim _thIntegracao As New System.Threading.Thread(AddressOf Integracao)
    ''' <summary>
    ''' Replaced by a fresh login form on every authorization and disposed once the dialog closes.
    ''' </summary>
    Private _oLogin As New FormLogSql
    Dim _oData As New Auxiliares.Data
    Private _dtProp As New DataTable
    Private _dtLoja As New DataTable
    Private _dtProd As New DataTable
    Private _dtEst As New DataTable
    Private _dtVenda As New DataTable
    Private _dtConf As New DataTable
    Private _dtRet As New DataTable
    Dim _strApoComissao As Comissao

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents EnvioTimer As System.Windows.Forms.Timer
    Friend WithEvents ValnevikNotifyIcon As NotifyIcon
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ConfiguraçãoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BancoDeDadosToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SairToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VersãoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TempoTimer As System.Windows.Forms.Timer
    Friend WithEvents Label3 As Label
    Friend WithEvents HoraLabel As Label
    Friend WithEvents InfoRichTextBox As RichTextBox
    Friend WithEvents InfoLabel As Label
    Friend WithEvents EcommerceLabel As Label
    Friend WithEvents IntegracaoTimer As System.Windows.Forms.Timer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BancoDeDadosToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim oFrmConfig As New FormConfig
        Dim bConectou As Boolean
        Dim bPer As Boolean
        Dim bPerm As Boolean = False
        Try
            ' Both the menu item's Enabled state and _bTravado block re-entry; the item is then
            ' disabled so a second click cannot start another modal flow.
            If BancoDeDadosToolStripMenuItem.Enabled = True AndAlso _bTravado = False Then
                BancoDeDadosToolStripMenuItem.Enabled = False
                ' Records that this call paused the threads, so the Finally block resumes them
                ' only in that case, including after an exception.
                bPerm = True
                StopThreads(True)
                ' bConectou comes back through ByRef and tells a rejected user apart from a failed
                ' or skipped connection.
                bPer = Autorizacao("Entrando Em Configuração de Banco.", False, bConectou)
                If bPer Then
                    GravaMsg("Entrando Em Configuração de Banco.", True, False)
                    oFrmConfig.ShowDialog()
                    ' Runs after the dialog closes, so any change made there to the ATIVO key of
                    ' the Ecommerce section in Web.cfg reaches _sEcommerce.
                    objINI.VarIni("Ecommerce", "ATIVO", _sEcommerce, CurDir() & "\Web.cfg", "R")
                    GravaMsg("Configuração de Banco Finalizada.", True, False)
                Else
                    ' Only reports a refused user when the connection worked; Autorizacao already
                    ' shows a message when the connection fails.
                    If bConectou = True Then
                        GravaMsg("Usuário Não Autorizado.", True, False)
                    End If
                End If
                BancoDeDadosToolStripMenuItem.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro BancoDeDadosToolStripMenuItem_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BancoDeDadosToolStripMenuItem.Enabled = True
        Finally
            If bPerm = True Then
                StopThreads(False)
            End If
        End Try
    End Sub

    Private Sub ValnevikNotifyIcon_MouseDoubleClick_1(sender As Object, e As MouseEventArgs)
        ' Only a left double click restores the window through VerificaState; a
        ' ThreadAbortException is swallowed without a trace, and any other error is logged through
        ' GravaMsg.
        Try
            If e.Button = MouseButtons.Left Then
                VerificaState()
            End If
        Catch ThreadEx As Threading.ThreadAbortException
        Catch ex As Exception
            GravaMsg("NotifyIcon_MouseDoubleClick" & vbNewLine & ex.Message, False, True)
        End Try
    End Sub

    Private Sub VersãoToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            ' Shows a fixed version text; it is not read from the assembly.
            MessageBox.Show(Me, "VERSÃO 2.0" & vbNewLine & "01/04/2024", "Versão", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            GravaMsg(ex.Message & " - VersãoToolStripMenuItem_Click", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates one product row keyed by COD_PRODUTO alone. dtProd is ByRef because a
    ''' table with no columns is replaced by a new table with seven untyped columns, and the caller
    ''' must receive that table.
    ''' </summary>
    Private Sub AdicionaProd(ByRef dtProd As DataTable, ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sCurvaQ As String, ByVal sRankQ As String, ByVal sCurvaV As String, ByVal sRankV As String, ByVal sLinha As String)
        Dim iLin As Integer = -1
        Dim bEncontrou As Boolean = False
        Try
            If dtProd.Columns.Count() = 0 Then
                dtProd = New DataTable
                dtProd.Columns.Add("COD_LOJA")
                dtProd.Columns.Add("COD_PRODUTO")
                dtProd.Columns.Add("CURVA_ABCQ")
                dtProd.Columns.Add("CURVA_ABCV")
                dtProd.Columns.Add("CURVA_RANKQ")
                dtProd.Columns.Add("CURVA_RANKV")
                dtProd.Columns.Add("COD_LINHA_PRODUTO")
            End If
            If dtProd.Rows.Count > 0 Then
                ' Linear search for the first row with the same product code; the store code is
                ' not compared, so the same product from two stores shares one row.
                For iCont As Integer = 0 To dtProd.Rows.Count - 1
                    If dtProd.Rows(iCont)("COD_PRODUTO") = sCodProd Then
                        bEncontrou = True
                        iLin = iCont
                        Exit For
                    End If
                Next
                ' Only a new row gets store, product and line; an existing row keeps the store and
                ' line it was created with.
                If bEncontrou = False Then
                    dtProd.Rows.Add()
                    iLin = dtProd.Rows.Count - 1
                    dtProd.Rows(iLin)("COD_LOJA") = sCodLoja
                    dtProd.Rows(iLin)("COD_PRODUTO") = sCodProd
                    dtProd.Rows(iLin)("COD_LINHA_PRODUTO") = sLinha
                End If
                ' An empty curve leaves its curve and rank pair untouched, so quantity and value
                ' curves can arrive in separate calls. Example: row P1 has ABCQ "A"; the call (P1,
                ' "", "", "B", "3") finds the row, keeps "A" and sets ABCV "B" and RANKV "3".
                If sCurvaQ <> String.Empty Then
                    dtProd.Rows(iLin)("CURVA_ABCQ") = sCurvaQ
                    dtProd.Rows(iLin)("CURVA_RANKQ") = sRankQ
                End If
                If sCurvaV <> String.Empty Then
                    dtProd.Rows(iLin)("CURVA_ABCV") = sCurvaV
                    dtProd.Rows(iLin)("CURVA_RANKV") = sRankV
                End If
            Else
                ' With no rows yet, the row is added without searching, and the same empty-curve
                ' rules apply.
                dtProd.Rows.Add()
                iLin = dtProd.Rows.Count - 1
                dtProd.Rows(iLin)("COD_LOJA") = sCodLoja
                dtProd.Rows(iLin)("COD_PRODUTO") = sCodProd
                dtProd.Rows(iLin)("COD_LINHA_PRODUTO") = sLinha
                If sCurvaQ <> String.Empty Then
                    dtProd.Rows(iLin)("CURVA_ABCQ") = sCurvaQ
                    dtProd.Rows(iLin)("CURVA_RANKQ") = sRankQ
                End If
                If sCurvaV <> String.Empty Then
                    dtProd.Rows(iLin)("CURVA_ABCV") = sCurvaV
                    dtProd.Rows(iLin)("CURVA_RANKV") = sRankV
                End If
            End If
        Catch ex As Exception
            ' Wraps the error with the method name so callers can tell where it came from; only
            ' the message text is kept.
            Throw New Exception("Erro AdicionaProd" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' PegaCaixa loads the tills for the given date into dtTemp, and each till's counter key is
    ''' deleted from the VDA section. Example: CAIXA " 03 " deletes key "03Nro".
    ''' </summary>
    Private Sub ApagaCaixa(ByVal sdtAnt As Object)
        Dim dtTemp As New DataTable
        Try
            PegaCaixa(sdtAnt, dtTemp)
            For iCont As Integer = 0 To dtTemp.Rows.Count - 1
                With dtTemp.Rows(iCont)
                    objINI.DelChave("VDA", .Item("CAIXA").ToString.Trim & "Nro", CurDir() & "\web.cfg")
                End With
            Next
        Catch ex As Exception
            Throw New Exception("ApagaCaixa - " & ex.Message)
        End Try
    End Sub

    Private Function Autorizacao(ByVal sFuncao As String, ByVal bFechamento As Boolean, ByRef bConecta As Boolean) As Boolean
        Dim bConectou As Boolean
        Dim bAch As Boolean
        Dim bConfirm As Boolean
        Dim iCont As Integer = 0
        Try
            bAch = False
            bConectou = False
            bConfirm = False
            GravaMsg("Solicitando Autorização.", False, False)
            ' Refreshes the shared server list, the web flag and the franchise flag before each
            ' authorization, so configuration edits take effect without a restart.
            Call ClassFuncao.PegaDados(_strServer, _sWeb, _bFranquia)
            If _strServer IsNot Nothing Then
                ' Picks the first server whose sWeb is "S", ignoring case; if none is found the
                ' loop leaves iCont equal to Length, which is reset to 0. Example: flags N, S, S
                ' give iCont = 1.
                If _sWeb = "S" AndAlso _strServer.Length > 0 Then
                    For iCont = 0 To _strServer.Length - 1
                        If _strServer(iCont).sWeb.ToUpper() = "S" Then
                            Exit For
                        End If
                    Next
                    If iCont > _strServer.Length - 1 Then
                        iCont = 0
                    End If
                Else
                    iCont = 0
                End If
                If _sWeb = "S" Then
                    ' Connects only in web mode; on failure it returns False at once, and the
                    ' Finally block still copies bConectou (False) to bConecta.
                    bConectou = VerDadosInicial(Me, _strServer(iCont), GenericCommand.GenericConnection, True, False, Almevik.ProPublicas.sCodLoja, True, False, False, Auxiliar.TipoConexao.PRINCIPAL, False)
                    If bConectou = True Then

                    Else
                        Call MessageBox.Show("Não Foi Possível Conectar Ao Banco.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                Else
                    bConectou = False
                End If
                If bFechamento = True Then
                    ' Closing requires an explicit Yes; No leaves bAch False and skips the login.
                    bConfirm = MessageBox.Show(Me, "Tem Certeza Que Deseja Fechar?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = DialogResult.Yes
                Else
                    bConfirm = True
                End If
                If bConfirm = True Then
                    ' The login dialog appears only in web mode; otherwise the function returns
                    ' False with bConecta False.
                    If _sWeb = "S" Then
                        _oLogin = New FormLogSql
                        ' Module 490 and the current store code go to the login form, which sets
                        ' the access flags checked below.
                        _oLogin._iModulo = 490
                        _oLogin._sCodLoja = ProPublicas.sCodLoja
                        _oLogin.ShowDialog()
                        ' Any one of the access, total or master flags grants permission; when
                        ' closing, the exit is recorded with the billing date and store taken from
                        ' drEmpresa.
                        If _oLogin._bAcesso = True OrElse _oLogin._bTotal = True OrElse _oLogin._bMaster = True Then
                            If bFechamento = True Then Call Registra_Ocor("Usuario " & _oLogin.UsuarioTextBox.Text & " Saiu Do ValneVik.", _oData.DToST(drEmpresa("DTA_FATURAMENTO"), False), Trim(drEmpresa("COD_LOJA").ToString), "U", ProPublicas.sCodLoja, ProPublicas.sUser, Nothing)
                            bAch = True
                        Else
                            ' When _bF9 is set, the refusal message is suppressed, but permission
                            ' is still denied.
                            If _oLogin._bF9 = False Then
                                Call MessageBox.Show(Me, "Usuário Não Tem Permissão Para " & sFuncao, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                bAch = False
                            End If
                        End If
                        _oLogin.Dispose()
                    End If
                End If
            Else
                ' Shown when PegaDados leaves _strServer as Nothing; bAch is never set on this
                ' path, so the function returns False.
                Call MessageBox.Show("Não Existe Informação de Banco de Dados Para Autorização. Validação de Usuário Local.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            Throw New Exception("Erro Autorizacao" & vbNewLine & ex.Message)
        Finally
            ' In Finally so the caller gets the connection result even when an exception is
            ' rethrown.
            bConecta = bConectou
        End Try
        Return bAch
    End Function

    ''' <summary>
    ''' Inserts the product for _sCodLoja only when sWeb is "N" (any case) and returns
    ''' InsertProduto's result; otherwise it returns an empty string.
    ''' </summary>
    Private Function CadastraWeb(ByVal sWeb As String, ByVal sDscPrd As String, ByVal sCdPrd As String, dEstoque As Decimal, dVlPmu As Decimal, dVenda As Decimal, dCompra As Decimal, dEmbalagem As Decimal) As String
        Dim sRet As String
        Try
            sRet = String.Empty
            ' Apostrophes are removed from the description before it is passed to InsertProduto.
            sDscPrd = sDscPrd.Replace("'", "")
            If sWeb.ToUpper = "N" Then
                sRet = ClassCommand.InsertProduto(sCdPrd, sDscPrd, _sCodLoja, dEstoque, dVlPmu, dCompra, dVenda, dEmbalagem)
            End If
        Catch ex As Exception
            ' Errors are logged, not rethrown, so an empty result can mean either a skipped insert
            ' or a failed one.
            GravaMsg("Erro Cadastra Produtos:" & vbNewLine & ex.Message & vbNewLine, False, True)
            sRet = String.Empty
        End Try
        Return sRet
    End Function
End Class
