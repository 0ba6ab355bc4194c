' Shows the store's active integrations in a combo box and lets the user view, edit, reset and
' save each one's connection settings, such as URL, credentials and time-outs. On load,
' GetConfiguracao fills a sorted list that is bound to the combo. Choosing an entry redraws a set
' of numbered labels and text boxes in read-only view mode. F12 switches between view and edit
' mode and saves changes. F9 cancels an edit or closes the form. The mode is carried by
' ComboBoxIntegracao.Enabled: the combo is enabled in view mode and disabled while editing.
' _sGuardaDados holds a text snapshot of the fields, and comparing against it decides whether
' anything changed. For the Conciliadora integration a link opens FormProdutos with product and
' bank data.
Imports Auxiliares
Imports Almevik
Imports Integracao.ClassIntegracoes

Public Class FormConfigIntegracoes
    Inherits Form

    Public Const UISF_ACTIVE = &H4

    ''' <summary>
    ''' Must be assigned by the caller before the form loads. Load reads the integrations through
    ''' it, and saving and the product dialog also go through it.
    ''' </summary>
    Public oClassIntegracoes As ClassIntegracoes = Nothing
    Public _dtPromocoes As DataTable = Nothing
    ''' <summary>
    ''' Progress window shared by the methods below. Auxiliar.IniciaShow fills it and
    ''' Auxiliar.FechaShowAndNull closes it.
    ''' </summary>
    Private oMSG As FrmShowAlert = Nothing

    ''' <summary>
    ''' Bound to ComboBoxIntegracao and sorted by Descricao. FindIntegracao hands out its elements
    ''' themselves, so GravarDados edits these items in place.
    ''' </summary>
    Private olstIntegracoesAtivas As List(Of ClassIntegracoes.IntegracoesAtivas)
    ''' <summary>
    ''' Closing is allowed only while this is True, and only the view-mode branch of F9Button_Click
    ''' sets it.
    ''' </summary>
    Private _bClose As Boolean
    ''' <summary>
    ''' Makes OnShown run its extra step on the first show only.
    ''' </summary>
    Private bShow As Boolean
    ''' <summary>
    ''' Snapshot from MontaDadosString, taken when a record is drawn in view mode. F9 and F12
    ''' compare it with the current fields to detect edits.
    ''' </summary>
    Private _sGuardaDados As String = ""

    Public Sub New()

        ' Esta chamada é exigida pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().
        Dim sControlName As String = ""

        ' KeyPreview lets FormConfigIntegracoes_KeyDown see Enter, F9 and F12 before the focused
        ' control does.
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Configurar Integrações"
        ' The designer size becomes the minimum, so the anchored layout below never shrinks past
        ' its original arrangement.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False
        Me.ControlBox = True

        ' Only direct children of the form are visited. Text boxes, buttons and combos are found
        ' by their type's full name, for example "System.Windows.Forms.TextBox" contains
        ' "textbox".
        For Each oCOntrol As Control In Me.Controls
            sControlName = oCOntrol.GetType.ToString

            If oCOntrol.GetType Is GetType(Label) Then
                '
                If oCOntrol Is LabelIntegracao Then
                    DirectCast(oCOntrol, Label).Anchor = AnchorStyles.Left + AnchorStyles.Top

                Else
                    DirectCast(oCOntrol, Label).Anchor = AnchorStyles.Left
                    '

                End If

            ElseIf oCOntrol.GetType Is GetType(LinkLabel) Then
                '
                DirectCast(oCOntrol, LinkLabel).Anchor = AnchorStyles.Right

            ElseIf sControlName.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                '
                DirectCast(oCOntrol, TextBox).Anchor = AnchorStyles.Left + AnchorStyles.Right

            ElseIf sControlName.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                '
                DirectCast(oCOntrol, Button).Anchor = AnchorStyles.Left + AnchorStyles.Top

            ElseIf sControlName.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                '
                If oCOntrol IsNot ComboBoxIntegracao Then
                    DirectCast(oCOntrol, ComboBox).Anchor = AnchorStyles.Left + AnchorStyles.Right

                Else
                    DirectCast(oCOntrol, ComboBox).Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
                    '
                End If


            End If
        Next

        ' These lines run after the loop so they override the generic Label and LinkLabel anchors
        ' it gave to the link and to the frame lines.
        llblValorPadrao.Anchor = AnchorStyles.Left + AnchorStyles.Bottom

        lblTopLine.Anchor = AnchorStyles.Left + AnchorStyles.Top + AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Left + AnchorStyles.Top + AnchorStyles.Bottom
        lblRightLine.Anchor = AnchorStyles.Right + AnchorStyles.Top + AnchorStyles.Bottom

        lblMiddleLineTop.Anchor = AnchorStyles.Left + AnchorStyles.Top + AnchorStyles.Right
        lblMiddleLineBottom.Anchor = AnchorStyles.Left + AnchorStyles.Bottom + AnchorStyles.Right

        lblBottomLine.Anchor = AnchorStyles.Left + AnchorStyles.Bottom + AnchorStyles.Right

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom

    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' One specific system-command message is intercepted. It calls
        ' Publicas.objAUX.MostrarDesktop and returns without reaching MyBase.WndProc, so the
        ' default handling for that command never runs.
        If m.Msg = &H112 Then
            If m.WParam.ToInt32() = &HF020 Then
                Publicas.objAUX.MostrarDesktop()
                Return
            End If
        End If

        Call MyBase.WndProc(m)

    End Sub

    Protected Overloads Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams()
            ' ORs an extra bit into the window class style on top of whatever the base form
            ' already requests.
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property

    Protected Overrides Sub OnShown(e As EventArgs)
        ' OnShown can be raised again, and the guard keeps the combo message below from being sent
        ' more than once.
        If bShow Then Return
        bShow = True

        ' Sends a message to the combo's native handle. This needs the handle to exist, which it
        ' does by the time the form is shown.
        clsWin32.SendMessage(ComboBoxIntegracao.Handle, &H128, clsWin32.MakeParam(2, 1), 0)
        MyBase.OnShown(e)


    End Sub

    Private Sub CarregaCombo()
        Try

            ' On failure GetConfiguracao leaves the list as Nothing. The combo then has no items,
            ' and the integration classes are not started.
            Call GetConfiguracao()

            ComboBoxIntegracao.DataSource = olstIntegracoesAtivas
            ComboBoxIntegracao.ValueMember = "Codigo"
            ComboBoxIntegracao.DisplayMember = "Descricao"

            If ComboBoxIntegracao.Items.Count > 0 Then
                ComboBoxIntegracao.SelectedIndex = 0

                ' Starts the per-integration classes for the loaded list. ValoresDefault later
                ' relies on each item's oClass being set here.
                Call oClassIntegracoes.IniciarClassesIntegracao(olstIntegracoesAtivas)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, "CarregaCombo: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Draws one record into the numbered fields. Each integration uses its own number of fields: 5
    ''' for Conciliadora, 4 for LocAPP and 3 for the other two. The same property can sit in
    ''' different boxes: Chave goes in TextBox004 for Conciliadora but TextBox002 for LocAPP and
    ''' SolleNix. GravarDados has to read the boxes with exactly the same mapping.
    ''' </summary>
    Private Sub DesenharTela(oIntegracao As IntegracoesAtivas, bExibir As Boolean)
        '
        If oIntegracao Is Nothing Then
            Return
        End If
        '
        TextBox001.Text = ""
        TextBox002.Text = ""
        TextBox003.Text = ""
        TextBox004.Text = ""
        TextBox005.Text = ""
        TextBox006.Text = ""
        TextBox007.Text = ""
        TextBox008.Text = ""
        llbl001.Text = ""
        '
        Select Case clsEnum.ToEnumFromString(Of enumIntegracao)(oIntegracao.Descricao)
            Case enumIntegracao.Conciliadora
                Label001.Text = "URL"
                Label002.Text = "Empresa (ID)"
                Label003.Text = "Senha"
                Label004.Text = "Chave"
                Label005.Text = "Time-Out Venda (segundos)"
                '
                llbl001.Text = "Produtos"
                '
                TextBox001.Text = oIntegracao.URL
                TextBox002.Text = oIntegracao.ClientId
                TextBox003.Text = oIntegracao.Senha
                TextBox004.Text = oIntegracao.Chave
                TextBox005.Text = oIntegracao.TimeOutVendas.ToString
                '
                Call Visivel(5, bExibir)
                '
                llbl001.Visible = True
                ' The product link works only in edit mode on an active record. In view mode
                ' Visivel has just enabled the combo, so the link stays disabled.
                llbl001.Enabled = (Not ComboBoxIntegracao.Enabled AndAlso oIntegracao.Status = "A")
                '
            Case enumIntegracao.LocAPP
                Label001.Text = "URL"
                Label002.Text = "Secret"
                Label003.Text = "Time-Out Clientes (segundos)"
                Label004.Text = "Time-Out Fatura (segundos)"
                llbl001.Text = ""
                '
                TextBox001.Text = oIntegracao.URL
                TextBox002.Text = oIntegracao.Chave
                TextBox003.Text = oIntegracao.TimeOutUP.ToString
                TextBox004.Text = oIntegracao.TimeOutDN.ToString
                Call Visivel(4, bExibir)
                '
                llbl001.Visible = False
                llbl001.Enabled = False
                '
            Case enumIntegracao.WSRalsaNex
                Label001.Text = "URL"
                Label002.Text = "Token"
                Label003.Text = "Time-Out"
                llbl001.Text = ""
                '
                TextBox001.Text = oIntegracao.URL
                TextBox002.Text = oIntegracao.Token
                TextBox003.Text = oIntegracao.TimeOutUP.ToString
                Call Visivel(3, bExibir)
                '
                llbl001.Visible = False
                llbl001.Enabled = False
                '
            Case enumIntegracao.SolleNix
                Label001.Text = "URL"
                Label002.Text = "Chave (Bearer)"
                Label003.Text = "Time-Out"
                '
                TextBox001.Text = oIntegracao.URL
                TextBox002.Text = oIntegracao.Chave
                TextBox003.Text = oIntegracao.TimeOutUP.ToString
                '
                Call Visivel(3, bExibir)
                llbl001.Visible = False
                llbl001.Enabled = llbl001.Visible

            Case Else
                ' For an unrecognized description no numbered field is shown and the combo stays
                ' usable.
                Call Visivel(0, True)
                '
        End Select

        ' The snapshot is taken only in view mode. Edit-mode redraws, including default values,
        ' keep the old snapshot, so F12 sees the difference and saves.
        If bExibir Then
            _sGuardaDados = MontaDadosString()
        End If


    End Sub

    Private Sub DesenharTela(bExibir As Boolean)
        Dim oFound As ICloneable = FindIntegracao()
        ' Draws a clone, so display code never touches the list item. Nothing is drawn when
        ' nothing is selected.
        If oFound IsNot Nothing Then Call DesenharTela(oFound.Clone, bExibir)
    End Sub

    Private Sub Executar_llbl001()
        '
        Try

            ' If FindIntegracao returns Nothing, the Clone call throws, and the Catch below
            ' reports it.
            Dim oIntegracao As IntegracoesAtivas = FindIntegracao.Clone

            Select Case clsEnum.ToEnumFromString(Of enumIntegracao)(oIntegracao.Descricao)
                Case enumIntegracao.Conciliadora
                    '
                    Auxiliar.IniciaShow(oMSG, "Verificando Informações dos Bancos !", Me, 0, True)
                    Dim oConciliadoraProdutos As API.ClassRetornoProdutos = Nothing
                    Dim oDadosProdutos As List(Of IntegracoesDadosProdutos) = Nothing
                    Dim dtADM As DataTable = Nothing
                    '
                    oDadosProdutos = Nothing
                    ' Bank payment data is filtered from 183 days before the company's billing
                    ' date, starting at midnight. For a billing date D, the filter value is D
                    ' minus 183 days followed by " 00:00:00".
                    dtADM = Integracoes.ClassConexao.GetDadosBD(Integracoes.ClassComandosSQL.SelectTBPagamentoBanco,
                                                     New List(Of String) From {"@codloja", "@dtahramovimentacao"},
                                                     New List(Of Object) From {ProPublicas.sCodLoja, Publicas.objDATA.DToS(CDate(Publicas.drEmpresa("dta_faturamento")).AddDays(-183)) & " 00:00:00"},
                                                     Auxiliar.TipoConexao.Padrao)

                    ' Products are requested only when the bank query returned a table. Otherwise
                    ' oConciliadoraProdutos stays Nothing and the method returns below without
                    ' opening the dialog.
                    If dtADM IsNot Nothing Then
                        '
                        Auxiliar.IniciaShow(oMSG, "Verificando Informações dos Produtos !" & vbNewLine &
                                            "(" & oIntegracao.Descricao & ")", Me, 0, True)
                        '
                        Dim oConcil As New ClassConciliadoraAPI(oClassIntegracoes, oIntegracao)
                        '

                        oConciliadoraProdutos = oConcil.GetProdutos

                    End If

                    Auxiliar.FechaShowAndNull(oMSG)

                    If oConciliadoraProdutos Is Nothing OrElse oConciliadoraProdutos.value.Count <= 0 Then
                        Return

                    End If
                    '
                    With oConciliadoraProdutos.value
                        oConciliadoraProdutos.value = .OrderBy(Function(oItem) oItem.Nome).ToList
                    End With
                    '
                    If oClassIntegracoes.DadosProdutos IsNot Nothing Then
                        ' Passes on only the stored product data that belongs to this
                        ' integration's Codigo. It stays Nothing when oClassIntegracoes has no
                        ' product data.
                        oDadosProdutos = oClassIntegracoes.DadosProdutos.FindAll(Function(oItem) oItem.CodigoIntegracao = oIntegracao.Codigo)
                    End If
                    '
                    With New FormProdutos

                        .oClassIntegracoes = oClassIntegracoes
                        .oProdutos = oConciliadoraProdutos
                        .oDadosProdutos = oDadosProdutos
                        .dtADM = dtADM
                        .oEnumIntegracao = clsEnum.ToEnumFromString(Of enumIntegracao)(oIntegracao.Descricao)
                        ' Modal, so control returns here only after FormProdutos closes. Finally
                        ' then closes the progress window again.
                        .ShowDialog(Me)

                    End With
                    '
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, "Executar_llbl001: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Call Auxiliar.FechaShowAndNull(oMSG)
            '
        End Try
        '
    End Sub

    ''' <summary>
    ''' Returns the element of olstIntegracoesAtivas itself, not a copy, matched by the combo's
    ''' SelectedValue against Codigo. Returns Nothing when there is no selection or no match.
    ''' Callers that only display clone it, and GravarDados writes to it.
    ''' </summary>
    Private Function FindIntegracao() As ICloneable
        '
        Dim oReturn As ICloneable = Nothing
        Dim iPosition As Integer = -1
        Dim sCodigo As String = ""
        '
        If ComboBoxIntegracao.SelectedIndex > -1 Then
            '
            sCodigo = ComboBoxIntegracao.SelectedValue.ToString
            '
            iPosition = olstIntegracoesAtivas.FindIndex(Function(oItem) oItem.Codigo = sCodigo)

            If iPosition > -1 Then
                oReturn = olstIntegracoesAtivas(iPosition)
                '
            End If

        End If

        Return oReturn
        '
    End Function

    Private Sub FormConfigIntegracoes_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels every close request, including the title-bar button, until F9 in view mode sets
        ' _bClose.
        If Not _bClose Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FormConfigIntegracoes_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '
        _bClose = False
        bShow = False
        '
        Call Visivel(0, True)
        Call CarregaCombo()
        ' Draws the first item, which CarregaCombo has already selected, because setting
        ' SelectedIndex in code does not raise SelectionChangeCommitted.
        Call ComboBoxIntegracao_SelectionChangeCommitted(sender, Nothing)
        '
    End Sub

    Private Function GetConfiguracao() As Boolean
        '
        Dim blnReturn As Boolean = False
        olstIntegracoesAtivas = Nothing
        '
        Auxiliar.IniciaShow(oMSG, "Verificando Informações das Integrações !", Me, 0, True)

        Try

            ' The list is sorted by Descricao, so the combo order and index 0 follow alphabetical
            ' order.
            olstIntegracoesAtivas = oClassIntegracoes.GetIntegracoes("")

            With olstIntegracoesAtivas
                olstIntegracoesAtivas = .OrderBy(Function(oItem) oItem.Descricao).ToList
            End With

            blnReturn = True
            '
        Catch ex As Exception
            blnReturn = False
            olstIntegracoesAtivas = Nothing
            MessageBox.Show(Me, "GetConfiguracao: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Call Auxiliar.FechaShowAndNull(oMSG)
            '
        End Try
        '
        Return blnReturn
        '
    End Function

    ''' <summary>
    ''' Copies the edit fields into the live list item, sets Status, then persists it. Status
    ''' becomes "A" only when every required text for that integration is non-empty after trimming,
    ''' and "I" otherwise. For example, a Conciliadora with an empty Senha is saved as "I".
    ''' </summary>
    Private Sub GravarDados()
        '
        Auxiliar.IniciaShow(oMSG, "Gravando Informações da Integração !", Me, 0, True)
        Dim oIntegracao As IntegracoesAtivas = Nothing
        Dim oOriginal As IntegracoesAtivas = Nothing

        Try

            oIntegracao = FindIntegracao()
            ' A clone is kept before any field is written so the in-memory item can be restored if
            ' saving fails.
            oOriginal = oIntegracao.Clone

            Select Case clsEnum.ToEnumFromString(Of enumIntegracao)(oIntegracao.Descricao)
                Case enumIntegracao.Conciliadora
                    '
                    oIntegracao.URL = TextBox001.Text.Trim
                    oIntegracao.ClientId = TextBox002.Text.Trim  ' Empresa
                    oIntegracao.Senha = TextBox003.Text.Trim
                    oIntegracao.Chave = TextBox004.Text.Trim
                    ' A time-out that does not parse is stored as 0, because TryParse writes 0 on
                    ' failure. For example, "abc" gives TimeOutVendas = 0.
                    Integer.TryParse(TextBox005.Text.Trim, oIntegracao.TimeOutVendas)
                    '
                    If oIntegracao.URL <> String.Empty AndAlso
                        oIntegracao.ClientId <> String.Empty AndAlso
                        oIntegracao.Senha <> String.Empty AndAlso
                        oIntegracao.Chave <> String.Empty Then
                        oIntegracao.Status = "A"
                        '
                    Else
                        '
                        oIntegracao.Status = "I"
                        '
                    End If
                    '
                Case enumIntegracao.LocAPP
                    oIntegracao.URL = TextBox001.Text.Trim
                    oIntegracao.Chave = TextBox002.Text.Trim
                    Integer.TryParse(TextBox003.Text.Trim, oIntegracao.TimeOutUP)
                    Integer.TryParse(TextBox004.Text.Trim, oIntegracao.TimeOutDN)
                    '
                    If oIntegracao.URL <> String.Empty AndAlso
                        oIntegracao.Chave <> String.Empty Then

                        oIntegracao.Status = "A"
                        '
                    Else
                        '
                        oIntegracao.Status = "I"
                        '
                    End If
                    '
                Case enumIntegracao.WSRalsaNex
                    oIntegracao.URL = TextBox001.Text.Trim
                    oIntegracao.Token = TextBox002.Text.Trim
                    Integer.TryParse(TextBox003.Text.Trim, oIntegracao.TimeOutUP)
                    '
                    If oIntegracao.URL <> String.Empty AndAlso
                        oIntegracao.Token <> String.Empty Then
                        '
                        oIntegracao.Status = "A"
                        '
                    Else
                        '
                        oIntegracao.Status = "I"
                        '
                    End If

                Case enumIntegracao.SolleNix
                    oIntegracao.URL = TextBox001.Text.Trim
                    oIntegracao.Chave = TextBox002.Text.Trim
                    Integer.TryParse(TextBox003.Text.Trim, oIntegracao.TimeOutUP)
                    '
                    If oIntegracao.URL <> String.Empty AndAlso
                        oIntegracao.Chave <> String.Empty Then
                        '
                        oIntegracao.Status = "A"
                        '
                    Else
                        '
                        oIntegracao.Status = "I"
                        '
                    End If
                    '
            End Select
            '
            oClassIntegracoes.PutIntegracoes(oIntegracao)
            '
        Catch ex As Exception
            ' Reverts the shared list item to its pre-edit values. Without this, a failed save
            ' would still leave the edited values in olstIntegracoesAtivas and on the next redraw.
            If oOriginal IsNot Nothing Then
                With oIntegracao
                    .URL = oOriginal.URL
                    .ClientId = oOriginal.ClientId
                    .Senha = oOriginal.Senha
                    .Chave = oOriginal.Chave
                    .Token = oOriginal.Token
                    .TimeOutVendas = oOriginal.TimeOutVendas
                    .TimeOutUP = oOriginal.TimeOutUP
                    .TimeOutDN = oOriginal.TimeOutDN
                    .Status = oOriginal.Status
                End With
            End If
            MessageBox.Show(Me, "GravarDados: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Call Auxiliar.FechaShowAndNull(oMSG)
            '
        End Try

    End Sub

    ''' <summary>
    ''' Joins the eight trimmed field texts, each followed by a tab, into one string used only for
    ''' change detection. With TextBox001 = "abc" and the others empty, the result is "abc" followed
    ''' by eight tabs. Because of the trimming, whitespace-only edits do not count as changes.
    ''' </summary>
    Private Function MontaDadosString() As String
        '
        Dim sDadosString As String = ""
        '

        sDadosString += TextBox001.Text.Trim & vbTab &
                        TextBox002.Text.Trim & vbTab &
                        TextBox003.Text.Trim & vbTab &
                        TextBox004.Text.Trim & vbTab &
                        TextBox005.Text.Trim & vbTab &
            TextBox006.Text.Trim & vbTab &
            TextBox007.Text.Trim & vbTab &
            TextBox008.Text.Trim & vbTab

        Return sDadosString

    End Function

    Private Sub ComboBoxIntegracao_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBoxIntegracao.SelectionChangeCommitted
        ' Redraws in view mode, which also re-enables the combo and retakes the snapshot. F9 and
        ' F12 call this handler directly to leave edit mode.
        DesenharTela(True)

    End Sub

    Private Sub ShapeContainer1_Load(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Fills the edit fields with the default values from the selected integration's class without
    ''' changing the list item. The defaults reach storage only if the user then presses F12, which
    ''' sees the fields differ from the snapshot.
    ''' </summary>
    Private Sub ValoresDefault()
        '
        Dim oIntegracao As IntegracoesAtivas = Nothing
        Dim sCodigo As String = ""
        Dim sNomeIntegracao As String = ""
        Dim iPosition As Integer = -1

        If ComboBoxIntegracao.SelectedIndex > -1 Then
            '
            sCodigo = ComboBoxIntegracao.SelectedValue.ToString
            ' The integration type is read from the combo's displayed text, which is bound to
            ' Descricao.
            sNomeIntegracao = ComboBoxIntegracao.Text.Trim
            iPosition = olstIntegracoesAtivas.FindIndex(Function(oItem) oItem.Codigo = sCodigo)

            If iPosition < 0 Then
                Return
            End If

        End If
        '
        Select Case clsEnum.ToEnumFromString(Of enumIntegracao)(sNomeIntegracao)
            '
            Case enumIntegracao.Conciliadora
                ' oClass must be the concrete class matching the description. DirectCast throws if
                ' CarregaCombo's initialization left a different type.
                oIntegracao = DirectCast(olstIntegracoesAtivas(iPosition).oClass, ClassConciliadora) _
                        .GetValoresDefault(clsEnum.ToEnumFromString(Of enumIntegracao)(sNomeIntegracao))
                '
            Case enumIntegracao.LocAPP
                oIntegracao = DirectCast(olstIntegracoesAtivas(iPosition).oClass, ClassLocAPP) _
                        .GetValoresDefault(clsEnum.ToEnumFromString(Of enumIntegracao)(sNomeIntegracao))
                '
            Case enumIntegracao.WSRalsaNex
                oIntegracao = DirectCast(olstIntegracoesAtivas(iPosition).oClass, ClassWSRalsaNex) _
                .GetValoresDefault(clsEnum.ToEnumFromString(Of enumIntegracao)(sNomeIntegracao))
                '
            Case enumIntegracao.SolleNix
                oIntegracao = DirectCast(olstIntegracoesAtivas(iPosition).oClass, ClassSolleNix) _
                 .GetValoresDefault(clsEnum.ToEnumFromString(Of enumIntegracao)(sNomeIntegracao))

        End Select
        '
        If oIntegracao IsNot Nothing Then
            ' The default object carries only setting values, so its identity fields are copied
            ' from the list item before drawing.
            oIntegracao.Codigo = olstIntegracoesAtivas(iPosition).Codigo
            oIntegracao.Descricao = olstIntegracoesAtivas(iPosition).Descricao
            oIntegracao.oClass = olstIntegracoesAtivas(iPosition).oClass

            ' Draws with bExibir False so the form stays in edit mode and _sGuardaDados keeps the
            ' pre-default snapshot.
            Call DesenharTela(oIntegracao, False)
        End If
        '

    End Sub

    ''' <summary>
    ''' Shows the numbered controls 1 to iNivel and hides the rest, reading each control's number
    ''' from its name. For example, "Label003" becomes "003", which is 3, so it is visible when
    ''' iNivel is 3 or more. bExibir True makes the fields read-only. In edit mode the combo is
    ''' disabled whenever any field is shown.
    ''' </summary>
    Private Sub Visivel(iNivel As Integer, bExibir As Boolean)

        Dim sControlName As String = ""
        Dim iCodigo As Integer = -1

        For Each oCOntrol As Control In Me.Controls
            '
            sControlName = oCOntrol.GetType.ToString
            '
            If oCOntrol.GetType Is GetType(Label) Then

                ' The caption label and the frame-line labels are left alone.
                If oCOntrol IsNot LabelIntegracao AndAlso DirectCast(oCOntrol, Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) = -1 Then

                    sControlName = DirectCast(oCOntrol, Label).Name.ToLower.Replace("label", "")
                    ' iCodigo is reused across iterations. TryParse resets it to 0 when a name has
                    ' no numeric part, and such controls fall to the Else branch.
                    Integer.TryParse(sControlName, iCodigo)

                    If iCodigo > 0 Then
                        DirectCast(oCOntrol, Label).Visible = iNivel >= 1 AndAlso iCodigo <= iNivel
                        DirectCast(oCOntrol, Label).Enabled = Not bExibir
                        '
                    Else
                        ' An unnumbered label is shown only when more than one field is active.
                        DirectCast(oCOntrol, Label).Visible = iNivel > 1
                        '
                    End If
                    '
                End If

            ElseIf oCOntrol.GetType Is GetType(LinkLabel) Then
                '
                sControlName = DirectCast(oCOntrol, LinkLabel).Name.ToLower.Replace("llbl", "")
                Integer.TryParse(sControlName, iCodigo)

                If iCodigo > 0 Then
                    ' Every numbered link is hidden here. DesenharTela re-shows llbl001 afterwards
                    ' when the integration has one.
                    DirectCast(oCOntrol, LinkLabel).Visible = False
                    DirectCast(oCOntrol, LinkLabel).Enabled = False
                    '
                End If

            ElseIf sControlName.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                '
                sControlName = DirectCast(oCOntrol, TextBox).Name.ToLower.Replace("textbox", "")
                Integer.TryParse(sControlName, iCodigo)

                If iCodigo > 0 Then
                    DirectCast(oCOntrol, TextBox).Visible = iNivel >= 1 AndAlso iCodigo <= iNivel
                    DirectCast(oCOntrol, TextBox).Enabled = Not bExibir
                    '
                Else
                    '
                    DirectCast(oCOntrol, TextBox).Visible = iNivel > 1
                    '
                End If

            ElseIf sControlName.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                '
                If oCOntrol IsNot ComboBoxIntegracao Then
                    '
                    sControlName = DirectCast(oCOntrol, ComboBox).Name.ToLower.Replace("combobox", "")
                    Integer.TryParse(sControlName, iCodigo)

                    If iCodigo > 0 Then
                        DirectCast(oCOntrol, ComboBox).Visible = False
                        DirectCast(oCOntrol, ComboBox).Enabled = False
                        '
                    Else
                        '
                        DirectCast(oCOntrol, ComboBox).Visible = iNivel > 1
                        '
                    End If
                    '
                Else
                    '
                    If Not bExibir Then
                        ' In edit mode the combo is locked while fields are shown, so the record
                        ' cannot change under unsaved edits. iNivel 0 leaves it usable.
                        DirectCast(oCOntrol, ComboBox).Enabled = iNivel <= 0
                        '
                    Else
                        DirectCast(oCOntrol, ComboBox).Enabled = True
                        '
                    End If
                    '
                End If

            End If
        Next

        ' The default-values link has no number, so the loop skips it. It follows the first
        ' field's visibility and edit state instead.
        llblValorPadrao.Visible = Label001.Visible
        llblValorPadrao.Enabled = Label001.Enabled

    End Sub

    Private Sub FormConfigIntegracoes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyValue

            Case Keys.Enter
                ' Enter is left alone on buttons and on the combo. ComboBoxIntegracao_KeyDown then
                ' turns Enter on the combo into F12.
                If DirectCast(sender, Form).ActiveControl.GetType Is GetType(Button) OrElse DirectCast(sender, Form).ActiveControl Is ComboBoxIntegracao Then
                    Return
                End If

                e.Handled = True
                e.SuppressKeyPress = True


                Dim oNextControl As Control = Me.GetNextControl(Me.ActiveControl, True)
                '
                If TypeOf oNextControl Is Button OrElse Not oNextControl.Visible OrElse Not oNextControl.Enabled Then
                    '
                    F12Button.Select()
                    F12Button.Focus()
                    '
                Else

                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                End If
                '


            Case Keys.F9
                Call F9Button_Click(sender, New EventArgs)

            Case Keys.F12
                Call F12Button_Click(sender, New EventArgs)

        End Select

    End Sub

    ''' <summary>
    ''' Pressing Enter on the combo works like F12: in view mode it starts editing the selected
    ''' integration.
    ''' </summary>
    Private Sub ComboBoxIntegracao_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxIntegracao.KeyDown
        '
        Select Case e.KeyValue

            Case Keys.Enter
                Call F12Button_Click(sender, Nothing)

        End Select

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            If F9Button.Enabled Then

                ' Both buttons are disabled first so a repeated key or click cannot start a second
                ' run while this one is in progress.
                F9Button.Enabled = False
                F12Button.Enabled = False

                ' View mode, so the form closes. _bClose has to be set first, or FormClosing
                ' cancels the close.
                If ComboBoxIntegracao.Enabled Then
                    _bClose = True
                    Me.Close()
                    '
                Else
                    Dim drReturn As DialogResult = DialogResult.Yes
                    '
                    If _sGuardaDados <> MontaDadosString() Then
                        ' Confirmation appears only when the fields differ from the snapshot, and
                        ' its default button is No. Answering No leaves the form in edit mode with
                        ' the typed values kept.
                        drReturn = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & vbCr & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    End If

                    F9Button.Enabled = True
                    F12Button.Enabled = True

                    If drReturn = Windows.Forms.DialogResult.Yes Then
                        Call ComboBoxIntegracao_SelectionChangeCommitted(sender, Nothing)
                        ComboBoxIntegracao.Focus()
                        ComboBoxIntegracao.Select()

                    End If
                    '
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True

        End Try
        '
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        '
        Try

            If F12Button.Enabled Then
                '
                F9Button.Enabled = False
                F12Button.Enabled = False

                If ComboBoxIntegracao.Text.Trim <> "" Then

                    If Not ComboBoxIntegracao.Enabled Then
                        ' Saves only when something changed. The redraw that follows returns to
                        ' view mode either way and takes a new snapshot.
                        If _sGuardaDados <> MontaDadosString() Then
                            Call GravarDados()
                        End If

                        Call ComboBoxIntegracao_SelectionChangeCommitted(sender, Nothing)
                        ComboBoxIntegracao.Focus()
                        ComboBoxIntegracao.Select()

                    Else
                        ' View mode, so the same record is redrawn with editable fields and a
                        ' locked combo. The snapshot from view mode is kept for the later
                        ' comparison.
                        Call DesenharTela(False)

                    End If

                End If
                '
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            F9Button.Enabled = True
            F12Button.Enabled = True

        End Try
        '
    End Sub

    Private Sub llbl001_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llbl001.LinkClicked
        '
        Try

            If Me.llbl001.Enabled Then
                '
                Me.llbl001.Enabled = False
                F9Button.Enabled = False
                F12Button.Enabled = False

                If ComboBoxIntegracao.Text.Trim <> "" Then

                    ' Runs only in edit mode. DesenharTela also keeps the link disabled in view
                    ' mode.
                    If Not ComboBoxIntegracao.Enabled Then
                        '
                        Call Executar_llbl001()

                    End If

                End If
                '
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "llbl001_LinkClicked: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Re-enabled in every case so the link and buttons are usable again after the product
            ' dialog or an error.
            Me.llbl001.Enabled = True
            F9Button.Enabled = True
            F12Button.Enabled = True

        End Try
        '
    End Sub

    Private Sub llblValorPadrao_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblValorPadrao.LinkClicked

        ' Takes effect only on the fields shown for the selected integration. Its link is visible
        ' only when Label001 is.
        Call ValoresDefault()

    End Sub

End Class
