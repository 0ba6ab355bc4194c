' Implements a modal card picker for sales attendance. The user types or picks a card number, and
' the form queries card and budget rows built by ComandoClass, running them through _oAdo on the
' local connection opened at Load. It leaves the outcome in public fields for the caller to read
' after the form closes. PesquisaCartao2 is the central lookup, reached from Enter in the combo or
' from F12. Excluir and Liberar are keyboard-only actions that require a FormLogSql authorization
' before changing a card, and they record the event with Util.Registra_Ocor. _bCheck switches the
' form between two modes, changing the title, the messages, the logged focus code and the active
' hotkeys.
Imports Conexao
Imports Auxiliares
Imports Almevik
Public Class FormCartaoOrcamento
    ''' <summary>
    ''' Selects check mode: the form is retitled, the occurrence focus becomes "K" instead of "Y",
    ''' Alt+G is enabled and Alt+E disabled, and empty or in-use cards are reported differently.
    ''' </summary>
    Public _bCheck As Boolean
    ''' <summary>
    ''' Set only by F9Button_Click (F9, Esc, or a failed local connection), so the caller can tell a
    ''' cancel from a normal close.
    ''' </summary>
    Public _bF9 As Boolean
    ''' <summary>
    ''' _bEcf, _drCaixa and _sNroVenda are only passed unchanged to FuncoesClass.AbreGaveta on
    ''' Alt+G; nothing else here reads them.
    ''' </summary>
    Public _bEcf As Boolean
    ''' <summary>
    ''' Re-entry guard for the Alt+G drawer call: it is True only while AbreGaveta runs and is reset
    ''' to False afterwards or on error.
    ''' </summary>
    Public _bGaveta As Boolean
    ''' <summary>
    ''' When True, PesquisaCartao2 skips the check that refuses a card whose budget belongs to
    ''' another seller.
    ''' </summary>
    Public _bPesquisa As Boolean
    ''' <summary>
    ''' Set outside check mode when the typed card is free or already holds the current budget, and
    ''' both _sNroOrc and _sDtOrc are known.
    ''' </summary>
    Public _bCartaoNovo As Boolean
    ''' <summary>
    ''' Result row of the last lookup. It is Nothing when no card was chosen, the card was refused,
    ''' or only a card number is returned in _sComanda.
    ''' </summary>
    Public _drComanda As DataRow = Nothing
    Public _drCaixa As DataRow
    ''' <summary>
    ''' Card number handed back to the caller; a non-empty value, like a non-Nothing _drComanda,
    ''' makes PesquisaCartao2 close the form.
    ''' </summary>
    Public _sComanda As String
    Public _sNroVenda As String
    ''' <summary>
    ''' Number and date of the budget being worked on. Both feed SelectCartaoOrcamento, and both
    ''' must be non-empty for the new-card path in PesquisaCartao2.
    ''' </summary>
    Public _sNroOrc As String
    Public _sDtOrc As String
    ''' <summary>
    ''' Runs the SQL held in _oComando: GenericReadSql fills a DataTable and GenericExecSqlNonQuery
    ''' returns a success flag for writes.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Shared by every query in the form. FuncoesClass.ConectarLocal opens its connection on Load,
    ''' and each method overwrites CommandText before use.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Used for dates: DToS formats the company billing date passed to Registra_Ocor, and DToCT
    ''' formats budget dates inside log text.
    ''' </summary>
    Private _oData As New Auxiliares.Data

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' KeyPreview lets FormCartaoOrcamento_KeyDown see Esc, F9, F12 and the Alt/Ctrl shortcuts
        ' even while the combo box has focus.
        KeyPreview = True
        MinimizeBox = True 'Janela pode ser minimizada
        MaximizeBox = False 'Desabilita restauração da janela
        ShowIcon = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Cartão"
        MinimumSize = New Size(Width, Height) 'Tamanho minimo que janela pode ser redimensionada
        ShowInTaskbar = False
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H2000000 'Não repinta tela ate que todos os controle tenha sido desenhados.
            ' &H200 is the CS_NOCLOSE class style, which disables the window's Close button.
            ' Leaving the form therefore goes through F9/Esc, F12 or a successful lookup.
            cp.ClassStyle = cp.ClassStyle Or &H200 'Tira do form

            Return cp
        End Get
    End Property
    ''' <summary>
    ''' Keeps the dialog active whenever its position changes while it lacks focus, and replaces the
    ''' system minimize command.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_WINDOWPOSCHANGED As Integer = &H47
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_MINIMIZE As Integer = &HF020
        Select Case m.Msg
            Case WM_WINDOWPOSCHANGED
                ' Re-activates the form after any move, resize or z-order change that left it
                ' without focus.
                If Not Me.Focused AndAlso m.HWnd = Me.Handle Then
                    Me.Activate()
                End If
            Case WM_SYSCOMMAND
                If m.WParam.ToInt32() = SC_MINIMIZE Then
                    Publicas.objAUX.MostrarDesktop()
                    ' Exit Sub skips MyBase.WndProc, so the default minimize never reaches this
                    ' window; Publicas.objAUX.MostrarDesktop runs in its place.
                    Exit Sub
                End If
        End Select
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Cancel path: flags _bF9 and closes, leaving _drComanda and _sComanda as they are.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            _bF9 = True
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartaoComanda_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' F12 confirms. With text, it runs the same lookup as Enter. With an empty box, it clears the
    ''' result and closes, so the caller gets no card and _bF9 stays False.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If Trim(CartaoComboBox.Text) <> String.Empty Then
                PesquisaCartao2(Trim(CartaoComboBox.Text))
            Else
                _drComanda = Nothing
                _sComanda = String.Empty
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the typed card after a login through FormLogSql, and only when the card holds no
    ''' budget. It returns True only if the delete command succeeded.
    ''' </summary>
    Private Function Excluir() As Boolean
        Dim oLogSql As New FormLogSql
        Dim cFoco As New String(String.Empty)
        Dim dt As New DataTable

        Try
            Excluir = False
            If CartaoComboBox.Text = String.Empty Then
                MessageBox.Show(Me, "Número de Cartão Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            _oComando.CommandText = ComandoClass.SelectComanda(CartaoComboBox.Text, _bCheck, ProPublicas.sUser, True)
            If _oAdo.GenericReadSql(dt, _oComando, "Cartão", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                ' An empty NRO_ORCAMENTO means the card is not tied to a budget; any other value
                ' blocks deletion with the "em Uso" message.
                If dt.Rows(0)("NRO_ORCAMENTO").ToString = String.Empty Then
                    oLogSql._sCodLoja = ProPublicas.sCodLoja
                    oLogSql._oConexao = _oComando.Connection
                    oLogSql.ShowDialog(Me)
                    ' _bF9 on the login form means it was cancelled; nothing is done and no
                    ' message is shown.
                    If Not oLogSql._bF9 Then
                        ' Either the _bMaster or the _bTotal flag from the login authorizes the
                        ' change.
                        If oLogSql._bMaster OrElse oLogSql._bTotal Then
                            _oComando.CommandText = ComandoClass.ExcluirComanda(CartaoComboBox.Text)
                            Excluir = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                            If Excluir Then
                                ' The focus code logged with the occurrence is "K" in check mode
                                ' and "Y" otherwise, the same rule used by Liberar and
                                ' PesquisaCartao2.
                                If _bCheck Then
                                    cFoco = "K"
                                Else
                                    cFoco = "Y"
                                End If

                                ' The log records the authorizing user's code and name, the
                                ' company billing date, the store code and the card number, on the
                                ' same connection.
                                Util.Registra_Ocor("Cartao " & CartaoComboBox.Text & " Excluido Pelo Usuário " & oLogSql._drUsuario("COD_USUARIO_SISTEMA") & "-" & oLogSql._drUsuario("DSC_USUARIO_SISTEMA") & "!", _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, cFoco, CartaoComboBox.Text, oLogSql._drUsuario("COD_USUARIO_SISTEMA"), _oComando.Connection)
                                MessageBox.Show(Me, "Cartão " & CartaoComboBox.Text & " Excluído !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show(Me, "Usuário não tem Permissão para Liberar Cartão !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    MessageBox.Show(Me, "Cartão " & CartaoComboBox.Text & " em Uso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, "Cartão " & CartaoComboBox.Text & " não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Errors are rethrown with a prefix; FormCartaoOrcamento_KeyDown, the only caller,
            ' shows them in a message box.
            Throw New Exception("Erro Excluir" & vbNewLine & ex.Message)
        Finally
            ' Runs on every exit, including the early Exit Function for an empty card number.
            oLogSql.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Frees a card (LiberaCartao) after a login. For a card marked used ("U"), it first asks
    ''' whether to release it, continue its abandoned budget, or cancel. sMsg is ByVal and serves
    ''' only as local state: it holds either the abandon text for the log or the "999999" marker,
    ''' which means no release.
    ''' </summary>
    Private Function Liberar(ByVal sMsg As String) As Boolean
        Dim oLogSql As New FormLogSql
        Dim cFoco As New String(String.Empty)
        Dim dt As New DataTable
        Dim oSMsg As New SMessages
        Dim dRes As DialogResult = Windows.Forms.DialogResult.Cancel

        Liberar = False
        Try
            If CartaoComboBox.Text = String.Empty Then
                MessageBox.Show(Me, "Número de Cartão Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If

            If _bCheck Then
                cFoco = "K"
            Else
                cFoco = "Y"
            End If

            _oComando.CommandText = ComandoClass.SelectComanda(CartaoComboBox.Text, _bCheck, ProPublicas.sUser, True)
            If _oAdo.GenericReadSql(dt, _oComando, "Cartão", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                _drComanda = dt.Rows(0)
                ' Only status "U" opens the three-button prompt. For other statuses sMsg stays as
                ' passed (String.Empty from Ctrl+L) and the release path follows directly.
                If _drComanda("STS_ORCAMENTO").ToString = "U" Then
                    dRes = oSMsg.SvMsgBox("Atenção", "Cartão UTILIZADO para a Venda " & _drComanda("NRO_ORCAMENTO").ToString & " !" & vbCr & _drComanda("COD_VENDEDOR").ToString & "-" & _drComanda("DSC_USUARIO_SISTEMA").ToString, MessageBoxIcon.Question, DialogResult.Yes.ToString & ";" & DialogResult.No.ToString & ";" & DialogResult.Cancel.ToString & ";", "&Liberar;Contin&uar;&Cancelar", Me, DialogResult.Cancel, ContentAlignment.MiddleCenter)
                    If dRes = DialogResult.Yes Then
                        ' Yes (Liberar) builds text that is later wrapped in parentheses and
                        ' appended to the release log. For example, card 12 on budget 345 adds
                        ' "(Cartão 12 Abandonado Orcamento: 345 <date>)".
                        sMsg = "Cartão " & CartaoComboBox.Text & " Abandonado Orcamento: " & _drComanda("NRO_ORCAMENTO").ToString & " " & _oData.DToCT(_drComanda("DTA_ORCAMENTO"))
                        _drComanda = Nothing
                    ElseIf dRes = DialogResult.No Then
                        ' No (Continuar) sets the marker so the release path is skipped. It then
                        ' reloads the card with its budget details, including ITENS, for the
                        ' continuation log.
                        dt = New DataTable
                        sMsg = "999999"
                        _oComando.CommandText = ComandoClass.SelectComandaOrcamento(_drComanda("NRO_CARTAO").ToString, _drComanda("STS_ORCAMENTO").ToString = "U", String.Empty, _bCheck)
                        If _oAdo.GenericReadSql(dt, _oComando, "TB_CARTAO_ORCAMENTO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                            _drComanda = dt.Rows(0)
                        Else
                            _drComanda = Nothing
                        End If
                    Else
                        ' Cancelar: the marker combined with a Nothing row means neither branch
                        ' below runs, so nothing changes.
                        _drComanda = Nothing
                        sMsg = "999999"
                    End If
                End If

                ' Release path: taken whenever sMsg holds anything but the marker, i.e. empty or
                ' the abandon text.
                If sMsg = String.Empty OrElse sMsg <> "999999" Then
                    ' The looked-up row is dropped so a release never hands a row back to the
                    ' caller.
                    _drComanda = Nothing
                    oLogSql._sCodLoja = ProPublicas.sCodLoja
                    oLogSql._oConexao = _oComando.Connection
                    oLogSql.ShowDialog(Me)
                    If Not oLogSql._bF9 Then
                        If oLogSql._bMaster OrElse oLogSql._bTotal Then
                            _oComando.CommandText = ComandoClass.LiberaCartao(CartaoComboBox.Text)

                            Liberar = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                            If Liberar Then
                                ' Only abandon text gets parentheses; a plain release log ends at
                                ' "!".
                                If sMsg <> String.Empty Then sMsg = "(" & sMsg & ")"

                                Util.Registra_Ocor("Cartao " & CartaoComboBox.Text & " Liberado Pelo Usuário " & oLogSql._drUsuario("COD_USUARIO_SISTEMA") & "-" & oLogSql._drUsuario("DSC_USUARIO_SISTEMA") & "!" & sMsg, _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, cFoco, CartaoComboBox.Text, oLogSql._drUsuario("COD_USUARIO_SISTEMA"), _oComando.Connection)
                                MessageBox.Show(Me, "Cartão " & CartaoComboBox.Text & " Liberado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Else
                            MessageBox.Show(Me, "Usuário não tem Permissão para Liberar Cartão !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                ElseIf _drComanda IsNot Nothing AndAlso sMsg = "999999" Then
                    _sComanda = _drComanda("NRO_CARTAO").ToString
                    Util.Registra_Ocor("Continuação de Cartão " & _sComanda & " Abandonado Orcamento: " & _drComanda("NRO_ORCAMENTO").ToString & " " & _oData.DToCT(_drComanda("DTA_ORCAMENTO")) & " Qtd Itens: " & _drComanda("ITENS"), _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, cFoco, CartaoComboBox.Text, ProPublicas.sUser, _oComando.Connection)
                    Me.Close()
                End If
            Else
                MessageBox.Show(Me, "Cartão " & CartaoComboBox.Text & " não Cadastrado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Same prefix-and-rethrow rule as Excluir; the KeyDown handler reports it.
            Throw New Exception("Erro Liberar " & vbNewLine & ex.Message)
        Finally
            oSMsg = Nothing
            oLogSql.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Opens the local connection and fills the combo with the card list. If the connection fails,
    ''' the form closes as if cancelled, with _bF9 set.
    ''' </summary>
    Private Sub FormCartaoComanda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dt As New DataTable

        Try
            If Not FuncoesClass.ConectarLocal(_oComando) Then
                MessageBox.Show(Me, "Não foi Possível Conectar na Base Local !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                F9Button_Click(sender, New System.EventArgs)
            Else
                _oComando.CommandText = ComandoClass.SelectComanda(String.Empty, _bCheck, ProPublicas.sUser, False)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_CARTAO_ORCAMENTO", Nothing, True) Then
                    If dt.Rows.Count > 0 Then
                        With CartaoComboBox
                            .DataSource = dt
                            .DisplayMember = "NRO_CARTAO"
                            .ValueMember = "NRO_CARTAO"
                        End With
                        ' SelectedIndex -1 leaves the box empty after binding, so no card is
                        ' preselected. With no rows the combo stays unbound and typing still
                        ' works.
                        CartaoComboBox.SelectedIndex = -1
                    End If
                End If

                ' The title set in the constructor is replaced only in check mode.
                If _bCheck Then Me.Text = "Cartão de Orçamento"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartaoComanda_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Central lookup shared by Enter and F12; an empty sCartao means browse. It first searches
    ''' cards by the current budget, then falls back to the general card query, and for a typed card
    ''' found by neither it offers registration. It closes the form when a row or number results;
    ''' otherwise it refocuses the combo with its text selected.
    ''' </summary>
    Private Sub PesquisaCartao2(ByVal sCartao As String)
        Dim dt As New DataTable
        Dim frm As Formbrowser = Nothing
        Dim sFoco As New String(String.Empty)
        Dim sUser As New String(String.Empty)

        Try
            ' Cleared first so a refused or empty search cannot leave an earlier row as the
            ' result.
            _drComanda = Nothing
            Dim bMostra As Boolean = False

            ' The seller filter applies only outside check mode; in check mode sUser stays empty.
            If Not _bCheck Then sUser = ProPublicas.sUser

            ' _oComando is shared by every query here, so leftover parameters are cleared before
            ' this one is built.
            _oComando.Parameters.Clear()
            _oComando.CommandText = ComandoClass.SelectCartaoOrcamento(sCartao, False, sUser, _bCheck, _sNroOrc, _sDtOrc)
            If _oAdo.GenericReadSql(dt, _oComando, "TB_CARTAO_ORCAMENTO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                If sCartao <> String.Empty Then
                    _drComanda = dt.Rows(0)
                    ' This branch covers a card that is free or already on this budget, with a
                    ' budget number and date known. For example, with _sNroOrc "345" and an empty
                    ' NRO_ORCAMENTO outside check mode, the card is returned as new and the form
                    ' closes at once.
                    If (_drComanda("NRO_ORCAMENTO").ToString = String.Empty OrElse _drComanda("NRO_ORCAMENTO").ToString = _sNroOrc) AndAlso (_sNroOrc <> String.Empty AndAlso _sDtOrc <> String.Empty) Then
                        If Not _bCheck Then
                            _drComanda = Nothing
                            _bCartaoNovo = True
                            _sComanda = sCartao
                            Me.Close()
                            Exit Sub
                        Else
                            _drComanda = Nothing
                            _sComanda = String.Empty
                            ' In check mode an empty card goes through GravaComanda with an empty
                            ' number and null values and is reported empty. Both results are
                            ' cleared, so the form stays open.
                            FuncoesClass.GravaComanda(Me, _oComando, _sComanda, DBNull.Value, DBNull.Value)
                            MessageBox.Show(Me, "Cartão " & sCartao & " Vazio !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    ElseIf _drComanda("NRO_ORCAMENTO").ToString = String.Empty OrElse _drComanda("NRO_ORCAMENTO").ToString = _sNroOrc Then
                        ' Same free-or-same-budget card without a known budget: only check mode
                        ' reports it empty. Outside check mode the row is kept and goes on to the
                        ' ownership check.
                        If _bCheck Then
                            _drComanda = Nothing
                            _sComanda = String.Empty
                            FuncoesClass.GravaComanda(Me, _oComando, _sComanda, DBNull.Value, DBNull.Value)
                            MessageBox.Show(Me, "Cartão " & sCartao & " Vazio !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    ' Browse: every matching card is listed in Formbrowser, and the first selected
                    ' row, if any, becomes the result. bMostra records that a list was shown.
                    bMostra = dt.Rows.Count > 0
                    frm = New Formbrowser
                    frm._sTipo = "F"
                    frm._sTitulo = "Cartões - " & dt.Rows.Count
                    frm._objData = dt
                    frm.ShowDialog(Me)

                    If frm._dtSel.Rows.Count > 0 Then
                        _drComanda = frm._dtSel.Rows(0)
                    End If
                End If

                ' Unless _bPesquisa is set, a card whose budget belongs to another seller is
                ' refused and the form stays open for another try.
                If Not _bPesquisa AndAlso _drComanda IsNot Nothing AndAlso _drComanda("NRO_ORCAMENTO").ToString <> String.Empty AndAlso _drComanda("COD_VENDEDOR").ToString <> ProPublicas.sUser Then
                    MessageBox.Show(Me, "Cartão em USO com Venda " & _drComanda("NRO_ORCAMENTO").ToString & " !" & vbCr & _drComanda("COD_VENDEDOR").ToString & "-" & _drComanda("DSC_USUARIO_SISTEMA").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    _drComanda = Nothing
                    Exit Sub
                End If
                If _drComanda IsNot Nothing Then
                    If sCartao = String.Empty Then sCartao = _drComanda("NRO_CARTAO").ToString
                    _sComanda = sCartao
                    ' Outside check mode, reopening a card that already has a dated budget is
                    ' logged before the form closes.
                    If Not _bCheck AndAlso _drComanda("DTA_ORCAMENTO") IsNot DBNull.Value AndAlso _drComanda("NRO_ORCAMENTO").ToString <> String.Empty Then
                        sFoco = "Y"
                        Util.Registra_Ocor("Cartão Aberto ja Com Informação " & sCartao & " Orcamento: " & _drComanda("NRO_ORCAMENTO").ToString & " " & _oData.DToCT(_drComanda("DTA_ORCAMENTO")) & " Qtd Itens: " & _drComanda("ITENS"), _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, sFoco, CartaoComboBox.Text, ProPublicas.sUser, _oComando.Connection)
                    End If
                End If
            Else
                ' No card tied to the current budget: fall back to the general card query.
                _oComando.CommandText = ComandoClass.SelectComanda(sCartao, _bCheck, ProPublicas.sUser, False)
                If _oAdo.GenericReadSql(dt, _oComando, "TB_CARTAO_ORCAMENTO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                    ' Several cards let the user pick. A single card is taken only if it has a
                    ' budget; otherwise it counts as no result.
                    If dt.Rows.Count > 1 Then
                        bMostra = True
                        frm = New Formbrowser
                        frm._sTipo = "F"
                        frm._sTitulo = "Cartões"
                        frm._objData = dt
                        frm.ShowDialog(Me)

                        If frm._dtSel.Rows.Count > 0 Then
                            _drComanda = frm._dtSel.Rows(0)
                        End If
                    ElseIf dt.Rows(0)("NRO_ORCAMENTO").ToString <> String.Empty Then
                        _drComanda = dt.Rows(0)
                    Else
                        _drComanda = Nothing
                    End If

                    If Not _bPesquisa AndAlso _drComanda IsNot Nothing AndAlso _drComanda("NRO_ORCAMENTO").ToString <> String.Empty AndAlso _drComanda("COD_VENDEDOR").ToString <> ProPublicas.sUser Then
                        MessageBox.Show(Me, "Cartão em USO com Venda " & _drComanda("NRO_ORCAMENTO").ToString & " !" & vbCr & _drComanda("COD_VENDEDOR").ToString & "-" & _drComanda("DSC_USUARIO_SISTEMA").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        _drComanda = Nothing
                        Exit Sub
                    End If
                    If _drComanda IsNot Nothing Then
                        ' A card marked used ("U") is refused with the in-use warning.
                        If _drComanda("STS_ORCAMENTO").ToString = "U" Then
                            MessageBox.Show(Me, "Cartão em USO com Venda " & _drComanda("NRO_ORCAMENTO").ToString & " !" & vbCr & _drComanda("COD_VENDEDOR").ToString & "-" & _drComanda("DSC_USUARIO_SISTEMA").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            _drComanda = Nothing
                        End If
                        If _drComanda IsNot Nothing Then
                            If sCartao = String.Empty Then sCartao = _drComanda("NRO_CARTAO")
                            ' Reloads the chosen card with its budget details; the ITENS column
                            ' used in the logs comes from this query.
                            _oComando.CommandText = ComandoClass.SelectComandaOrcamento(sCartao, _drComanda("STS_ORCAMENTO").ToString = "U", String.Empty, _bCheck)
                            dt = New DataTable
                            If _oAdo.GenericReadSql(dt, _oComando, "TB_CARTAO_ORCAMENTO", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                                _drComanda = dt.Rows(0)
                                If _bCheck Then
                                    sFoco = "K"
                                Else : sFoco = "Y"
                                End If
                                ' The log text depends on the reloaded status: continuation of an
                                ' abandoned budget, or a card opened with an existing budget.
                                If _drComanda("STS_ORCAMENTO").ToString = "U" Then
                                    Util.Registra_Ocor("Continuação de Cartão " & sCartao & " Abandonado Orcamento: " & _drComanda("NRO_ORCAMENTO").ToString & " " & _oData.DToCT(_drComanda("DTA_ORCAMENTO")) & " Qtd Itens: " & _drComanda("ITENS"), _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, sFoco, CartaoComboBox.Text, ProPublicas.sUser, _oComando.Connection)
                                ElseIf _drComanda("NRO_ORCAMENTO").ToString <> String.Empty Then
                                    Util.Registra_Ocor("Cartão Aberto ja Com Informação " & sCartao & " Orcamento: " & _drComanda("NRO_ORCAMENTO").ToString & " " & _oData.DToCT(_drComanda("DTA_ORCAMENTO")) & " Qtd Itens: " & _drComanda("ITENS"), _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")), ProPublicas.sCodLoja, sFoco, CartaoComboBox.Text, ProPublicas.sUser, _oComando.Connection)
                                End If
                            Else
                                ' No budget row: in check mode, a typed card (not picked from the
                                ' list) is reported empty; otherwise its number alone is returned.
                                If _bCheck AndAlso Not bMostra Then
                                    _drComanda = Nothing
                                    MessageBox.Show(Me, "Cartão " & sCartao & " Vazio !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    _drComanda = Nothing
                                    _sComanda = sCartao
                                End If
                            End If
                        End If
                    Else
                        ' Messages appear only if no list was shown, because closing the list
                        ' without a choice is already the user's answer.
                        If Not bMostra Then
                            _drComanda = Nothing
                            If Not _bCheck Then
                                If sCartao = String.Empty Then 'Cartão não digitado (retorno da tela c/ volta venda)
                                    MessageBox.Show(Me, "Informe o Número do Cartão !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    ' Outside check mode a typed card with no budget is returned
                                    ' by number so the caller can start using it.
                                    _sComanda = sCartao
                                End If
                            Else
                                If sCartao <> String.Empty Then
                                    MessageBox.Show(Me, "Cartão " & sCartao & " Vazio !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    MessageBox.Show(Me, "Todos os Cartões estão Vazios !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        End If
                    End If

                ElseIf sCartao <> String.Empty Then
                    ' A typed card missed by the budget queries is looked up once more; if this
                    ' lookup finds nothing too, the user is offered to register it.
                    _oComando.CommandText = ComandoClass.SelectComanda(sCartao, _bCheck, ProPublicas.sUser, True)
                    If _oAdo.GenericReadSql(dt, _oComando, "Cartao", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                        If Not _bCheck Then
                            _drComanda = dt.Rows(0)
                            ' Outside check mode the card is accepted when it has no seller or
                            ' belongs to the current user. For example, with sUser "07",
                            ' COD_VENDEDOR "07" returns the number and "05" shows the warning.
                            If _drComanda("COD_VENDEDOR").ToString = String.Empty OrElse ProPublicas.sUser = _drComanda("COD_VENDEDOR").ToString Then
                                _drComanda = Nothing
                                _sComanda = sCartao
                            Else
                                MessageBox.Show(Me, "Cartão com Venda " & _drComanda("NRO_ORCAMENTO").ToString & " !" & vbCr & _drComanda("COD_VENDEDOR").ToString & "-" & _drComanda("DSC_USUARIO_SISTEMA").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                _drComanda = Nothing
                                _sComanda = String.Empty
                            End If
                        Else
                            MessageBox.Show(Me, "Cartão " & sCartao & " Vazio !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    ElseIf MessageBox.Show(Me, "Cartão " & sCartao & " não Localizado !" & vbNewLine & "Deseja Cadastrar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' Registering sets neither _drComanda nor _sComanda here.
                        _oComando.CommandText = ComandoClass.InsertComanda(sCartao)
                        If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                            MessageBox.Show(Me, "Não foi Possível Cadastrar Cartão !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show(Me, "Cartão Cadastrado " & sCartao & " com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    ' Browse with nothing found by either query.
                    MessageBox.Show(Me, "Não há Cartão com Orçamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            ' Any result closes the form; otherwise focus returns to the combo with its text
            ' selected for a new entry.
            If _drComanda IsNot Nothing OrElse _sComanda <> String.Empty Then
                Me.Close()
            End If

            Me.CartaoComboBox.Select()
            Me.CartaoComboBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaCartao2", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The list window is disposed on every exit, including the early Exit Sub paths.
            If frm IsNot Nothing Then frm.Dispose()
        End Try
    End Sub

    Private Sub CartaoComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CartaoComboBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Enter runs the lookup with surrounding spaces trimmed, the same as F12 with
                ' text.
                PesquisaCartao2(Trim(CartaoComboBox.Text))
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CartaoComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub CartaoComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CartaoComboBox.KeyPress
        Try
            ' Only digits, Backspace (8) and '.' (46) reach the box; for example, typing 'a' is
            ' discarded.
            If Not Char.IsDigit(e.KeyChar) And Convert.ToInt32(e.KeyChar) <> 8 And Convert.ToInt32(e.KeyChar) <> 46 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CartaoComboBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormCartaoOrcamento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                ' Esc and F9 both cancel through the same handler.
                Case Keys.Escape, Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)
                Case Keys.E
                    If (Control.ModifierKeys = Keys.Alt) AndAlso (Not _bCheck) Then 'ATENCAO NAO RETIRAR, siginifica Gaveta
                        Excluir()
                    End If
                Case Keys.G
                    ' Alt+G opens the drawer in check mode only; _bGaveta keeps AbreGaveta from
                    ' being entered again while a call is in progress.
                    If (Control.ModifierKeys = Keys.Alt) AndAlso _bCheck AndAlso Not _bGaveta Then
                        _bGaveta = True
                        FuncoesClass.AbreGaveta(Me, _drCaixa, _oComando, _sNroVenda, _bEcf)
                        ' Assigning Nothing to a Boolean sets it to False, which makes the
                        ' shortcut available again.
                        _bGaveta = Nothing
                    End If
                Case Keys.L
                    ' Ctrl+L releases the typed card, starting with an empty message, so a card
                    ' not marked "U" goes straight to the login.
                    If (Control.ModifierKeys = Keys.Control) Then
                        Liberar(String.Empty)
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartaoOrcamento_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Reset here too, so a failing drawer call does not leave Alt+G blocked.
            _bGaveta = Nothing
        End Try
    End Sub
End Class
