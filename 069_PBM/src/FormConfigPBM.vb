' Provides a settings window where the operator picks a PBM from a filtered list, then views,
' edits and saves its settings in up to eight numbered fields. CarregaCombo loads the PBM list,
' the stored configuration and the promotions through the nested CadastrarDadosPBM and binds the
' PBM selector. Each selection change runs DesenharTela, which relabels and fills the fields and
' calls Visivel to show only the ones that PBM uses. In view mode the selector is enabled and the
' fields are locked; in edit mode the selector is disabled. F12 moves from view mode into edit
' mode, and in edit mode it saves through GravarDados; F9 leaves edit mode or closes the window.
' _sGuardaDados holds a snapshot of the fields and is compared with MontaDadosString to detect
' edits, and CfgPbmPublic._dtDados is reloaded after every write or sub-dialog.
Imports Microsoft.VisualBasic
Imports Almevik
Imports Auxiliares
Imports Conexao

Public Class FormConfigPBM
    ''' <summary>
    ''' Data access helper created in Load. CarregaCombo, Executar_llbl001 and GravarDados all use
    ''' it to reload CfgPbmPublic._dtDados.
    ''' </summary>
    Dim _oCAD As CadastrarDadosPBM
    ''' <summary>
    ''' Holds the PBM rows that passed the terminal filter in CarregaCombo, with COD_PBM and DSC_PBM
    ''' columns. It is bound to PBMComboBox, so SelectedValue yields the one-character code that
    ''' every Select Case in this form switches on.
    ''' </summary>
    Dim _dtLista As DataTable = Nothing
    ''' <summary>
    ''' Promotions used to fill ComboBox001 with 'COD-DSC' items, and by RetornaPromocao to turn a
    ''' stored code back into that item text.
    ''' </summary>
    Public _dtPromocoes As DataTable = Nothing

    ''' <summary>
    ''' Set only by F9 in view mode. FormClosing cancels every close while it is False.
    ''' </summary>
    Private _bClose As Boolean = False
    ''' <summary>
    ''' Tab-joined snapshot of the fields, taken at the end of DesenharTela. F9 and F12 compare it
    ''' with MontaDadosString to detect unsaved edits.
    ''' </summary>
    Private _sGuardaDados As String = ""

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim Controle As Control
        Dim sTipoControle As String = ""

        ' Lets the form's KeyDown see F9 and F12 before the focused control does, so the shortcuts
        ' work from any field.
        Me.KeyPreview = True

        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Configurar PBMs"

        ' Sets the designer size as the minimum, so the anchoring below can only stretch the
        ' layout and never squeeze it.
        Me.MinimumSize = New Size(Width, Height)
        ' Anchors by control type, so resizing widens the inputs while captions stay on the left
        ' and link labels on the right. Label needs an exact type match because LinkLabel inherits
        ' from Label and must reach its own branch; the other types are matched by a substring of
        ' the type name.
        For Each Controle In Me.Controls
            sTipoControle = Controle.GetType.ToString
            If Controle.GetType Is GetType(System.Windows.Forms.Label) Then
                ' Only the caption whose text is 'pbm' stays pinned to the top. Other labels are
                ' anchored Left only, so they keep their relative vertical position as the form
                ' grows.
                If CType(Controle, Label).Text.ToLower = "pbm" Then
                    CType(Controle, Label).Anchor = AnchorStyles.Top Or AnchorStyles.Left
                Else
                    CType(Controle, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf Controle.GetType Is GetType(System.Windows.Forms.LinkLabel) Then
                CType(Controle, LinkLabel).Anchor = AnchorStyles.Right
            ElseIf sTipoControle.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(Controle, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ElseIf sTipoControle.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(Controle, Button).Anchor = AnchorStyles.Top Or AnchorStyles.Left
            ElseIf sTipoControle.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                ' The PBM selector is also pinned to the top, unlike the field combo, which moves
                ' with the other fields.
                If Not CType(Controle, ComboBox).Name.ToLower = "pbmcombobox" Then
                    CType(Controle, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    CType(Controle, ComboBox).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End If
        Next

        ' These explicit anchors must come after the loop, because the loop has already given
        ' every Label and LinkLabel a type-based anchor and would overwrite them if they ran
        ' first. The line labels form a frame that stretches with the form.
        llblValorPadrao.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblMiddleLineTop.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblMiddleLineBottom.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' Anchored to the bottom only, so the buttons follow the bottom edge and keep their
        ' horizontal position relative to the form's width.
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' Loads the PBM list and, only if it has rows, the stored configuration and the promotions,
    ''' then rebuilds both combos. Any failure is rethrown with the method name prefixed, and Load
    ''' has no handler of its own around this call.
    ''' </summary>
    Private Sub CarregaCombo()
        Dim dtLISTA As DataTable
        Dim bAdd As Boolean = False
        Try
            dtLISTA = Nothing

            If _oCAD.ListarPBM(dtLISTA, Me) Then
                ' ListarConfiguracao returns True unless it throws, so only an empty or failed PBM
                ' list stops the combos from being rebuilt.
                If _oCAD.ListarConfiguracao(CfgPbmPublic._dtDados, Me) Then
                    ' The Boolean result is not checked. The table itself is tested below, so an
                    ' empty promotion list leaves ComboBox001 with only its blank entry.
                    _oCAD.ListarPromocoes(_dtPromocoes, Me)

                    PBMComboBox.Items.Clear()

                    ComboBox001.Items.Clear()
                    ' The blank first item lets a PBM with no stored promotion show nothing
                    ' selected. DesenharTela also falls back to it for codes it cannot find.
                    ComboBox001.Items.Add("")
                    If _dtPromocoes IsNot Nothing AndAlso _dtPromocoes.Rows.Count > 0 Then
                        For iCnt As Int32 = 0 To _dtPromocoes.Rows.Count - 1
                            With _dtPromocoes.Rows(iCnt)
                                ' Item text is code, '-', description; for example code 12 and
                                ' description X give '12-X'. RetornaPromocao builds the same
                                ' string, and GravarDados splits it on '-' to store the promotion.
                                ComboBox001.Items.Add(.Item("COD_PROMOCAO").ToString & "-" & .Item("DSC_PROMOCAO").ToString)
                            End With
                        Next
                        ComboBox001.SelectedIndex = 0
                    End If

                    _dtLista = New DataTable("TB_PBMS")
                    _dtLista.Columns.Add("COD_PBM", GetType(String))
                    _dtLista.Columns.Add("DSC_PBM", GetType(String))
                    ' Keeps only the PBM codes that belong to the current mode. With no terminal
                    ' set these are M, F, C, D, U, O, B and T; with a terminal they are E, N, S
                    ' and 4. For example, code E is listed only when CfgPbmPublic._sTerminal has a
                    ' value.
                    For Each drPBM As DataRow In dtLISTA.Rows
                        bAdd = False
                        If String.IsNullOrEmpty(CfgPbmPublic._sTerminal) Then
                            bAdd = Publicas.objSTR.InList(drPBM.Item("COD_PBM").ToString.Trim, "M;F;C;D;U;O;B;T;", ";")
                        Else
                            bAdd = Publicas.objSTR.InList(drPBM.Item("COD_PBM").ToString.Trim, "E;N;S;4;", ";")
                        End If
                        If bAdd Then
                            _dtLista.Rows.Add({drPBM.Item("COD_PBM").ToString, drPBM.Item("DSC_PBM").ToString})
                        End If
                    Next

                    ' ValueMember and DisplayMember are set before DataSource so the binding uses
                    ' them from the start. Assigning DataSource can itself raise
                    ' SelectedIndexChanged and so run DesenharTela.
                    PBMComboBox.ValueMember = "COD_PBM"
                    PBMComboBox.DisplayMember = "DSC_PBM"

                    PBMComboBox.DataSource = _dtLista

                    ' Selects the first PBM explicitly so the screen is drawn for it in view mode.
                    ' With an empty filtered list nothing is selected, and the fields stay as
                    ' Visivel(0, True) left them in Load.
                    If PBMComboBox.Items.Count > 0 Then PBMComboBox.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro CarregaCombo" & vbNewLine & _
                                ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the field area for the selected PBM. bExibir True is view mode (fields disabled,
    ''' selector enabled) and False is edit mode (fields enabled, selector disabled through
    ''' Visivel). For each code it sets the captions and reads the stored values into fields in a
    ''' fixed position order. GravarDados writes them back with the same section names, keys,
    ''' positions and scopes. It then calls Visivel with the field count and finally snapshots the
    ''' fields into _sGuardaDados. iIndex receives the selector's index converted to a string.
    ''' </summary>
    Private Sub DesenharTela(ByVal iIndex As String, ByVal bExibir As Boolean)
        Dim sPBM As String = ""
        Dim sPBM_Base As String = ""
        Dim sDescr As String = ""
        Dim sCampo As String = ""

        ' A negative index (-1 when nothing is selected) leaves sPBM empty, so the code reaches
        ' Case Else and hides every numbered field. Reading SelectedValue with nothing selected
        ' would fail on ToString.
        If CDbl(iIndex) >= 0 Then
            sPBM = PBMComboBox.SelectedValue.ToString
            sDescr = PBMComboBox.Text.Trim
        End If

        ' All eight fields are cleared first because MontaDadosString includes every field,
        ' visible or not. Without this, text left from the previous PBM would enter the snapshot
        ' and the comparison made before saving.
        TextBox001.Text = "" : TextBox002.Text = "" : TextBox003.Text = "" : TextBox004.Text = "" : TextBox005.Text = "" : TextBox006.Text = "" : TextBox007.Text = "" : TextBox008.Text = ""
        llbl001.Text = ""
        Select Case sPBM

            Case "M"
                sPBM_Base = "ElloMais"

                Label001.Text = "URL"
                Label002.Text = "Token"
                Label003.Text = "Usuário"
                Label004.Text = "Vias"

                ' Geral values with an empty terminal are shared by all stations. The
                ' station-scoped PBMs below pass EstacaoTrabalho with CfgPbmPublic._sTerminal
                ' instead, and GravarDados must write each key with the same scope or the next
                ' redraw will not find it.
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "URL", TextBox001.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Token", TextBox002.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Usuario", TextBox003.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Vias", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, "")

                ' Visivel always hides TextBox003, so each PBM that uses a third text field shows
                ' it again here and applies the same enable rule as the other fields.
                Call Visivel(4, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir

            Case "E"
                sPBM_Base = "EPHARMA"

                Label001.Text = "Envio"
                Label002.Text = "Resposta"
                Label003.Text = "TimeOut"

                ' Station-scoped values are tied to the terminal in CfgPbmPublic._sTerminal. This
                ' matches the filter in CarregaCombo, which lists this code only when a terminal
                ' is set.
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "ENVIO", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "RESPOSTA", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "TIMEOUT", TextBox003.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                Call Visivel(3, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir

            Case "F"
                sPBM_Base = "Farmacia Popular"

                Label001.Text = "Usuario Farmacia"
                Label002.Text = "Senha Farmacia"
                Label003.Text = "Promoção"
                Label004.Text = "URL"
                Label005.Text = "Vias"
                llbl001.Text = "Vendedores"

                ' These keys are read with the station scope but an empty terminal, while
                ' GravarDados passes CfgPbmPublic._sTerminal. CarregaCombo lists this code only
                ' when that terminal is empty, so both sides use the empty terminal as long as it
                ' stays empty.
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Usuario Farmacia", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Senha Farmacia", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "")
                ' The promotion goes into sCampo rather than into a field, because ComboBox001
                ' shows it as 'COD-DSC' instead of the bare stored code.
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Promocao", sCampo, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "URL", TextBox004.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Vias", TextBox005.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, "")

                ' sCampo holds the stored promotion code. It becomes "COD-DSC" only when that code
                ' exists in _dtPromocoes, and that is the exact item text, so assigning Text
                ' selects it. An unknown or blank code selects the blank first entry.
                If RetornaPromocao(_dtPromocoes, sCampo, sCampo) Then
                    If ComboBox001.Items.Count > 0 Then ComboBox001.Text = sCampo
                ElseIf ComboBox001.Items.Count > 0 Then
                    ComboBox001.SelectedIndex = 0
                End If

                ' Five positions are laid out, but position 3 is shown through ComboBox001 instead
                ' of TextBox003. Visivel has hidden TextBox003, and this case leaves it hidden.
                Call Visivel(5, bExibir)
                ComboBox001.Visible = True
                ComboBox001.Enabled = Not bExibir

                ' llbl001 is captioned per PBM and acts through Executar_llbl001. Visivel hides it
                ' for every PBM, so only the cases that use it show it again.
                llbl001.Visible = True
                llbl001.Enabled = Not bExibir

            Case "N"
                sPBM_Base = "FuncionalCard"

                Label001.Text = "Resposta"

                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "RESPOSTA", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                ' A single field: Visivel(1) also hides the unnumbered labels and combos, which
                ' need a level above 1.
                Call Visivel(1, bExibir)

            Case "C"
                Dim oDados As New clsFuncionalCardWS.WC.WSCfg

                sPBM_Base = clsFuncionalCardWS._sSecaoCfg

                Label001.Text = "URL"
                Label002.Text = "Usuário"
                Label003.Text = "Senha"
                Label004.Text = "Vias"

                ' The URL, user and password come from BuscarDadosWC in read mode 'R' under the
                ' class's own section name; only Vias comes from the configuration table.
                ' GravarDados writes them back with mode 'W'.
                clsFuncionalCardWS.BuscarDadosWC(Me, oDados, sPBM_Base, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "R")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Vias", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, "")

                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sUsuario
                TextBox003.Text = oDados.sSenha

                Call Visivel(4, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir

            Case "S"
                sPBM_Base = "PREVSAUDE"

                Label001.Text = "Envio"
                Label002.Text = "Resposta"
                Label003.Text = "TimeOut"

                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "ENVIO", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "RESPOSTA", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "TIMEOUT", TextBox003.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                Call Visivel(3, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir

            Case "D"
                Dim oDados As New clsPrevSaudeWS.WC.WSCfg

                sPBM_Base = clsPrevSaudeWS._sSecaoCfg

                Label001.Text = "URL"
                Label002.Text = "Usuário"
                Label003.Text = "Senha"
                Label004.Text = "Token"
                Label005.Text = "Vias"

                ' Same split as code C, plus a fourth credential, the token, so Vias moves to
                ' position 5.
                clsPrevSaudeWS.BuscarDadosWC(Me, oDados, sPBM_Base, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "R")

                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sUsuario
                TextBox003.Text = oDados.sSenha
                TextBox004.Text = oDados.sToken
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Vias", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, "")

                Call Visivel(5, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir

            Case "T"
                sPBM_Base = "TRANSACTION"

                Label001.Text = "Caminho da Instalação"
                Label002.Text = "Arquivo Operadora"
                Label003.Text = "Envio"
                Label004.Text = "Resposta"
                Label005.Text = "Trace - Log"

                ' All five keys use the shared Geral scope. TextBox005 holds the trace flag, which
                ' ValoresDefault fills with 'S'.
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Caminho", TextBox001.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "ArqOpera", TextBox002.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "ENVIO", TextBox003.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "RESPOSTA", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "TRACE", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                Call Visivel(5, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir

            Case "4"
                sPBM_Base = "VIDALINK"

                Label001.Text = "Envio"
                Label002.Text = "Resposta"
                Label003.Text = "TimeOut"

                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "ENVIO", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "RESPOSTA", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "TIMEOUT", TextBox003.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal)
                Call Visivel(3, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir

            Case "B"
                sPBM_Base = "WSConvenio"

                Label001.Text = "URL"
                Label002.Text = "Publicação WS"
                Label003.Text = "Cadastrar Cartões"
                Label004.Text = "Token"
                Label005.Text = "Operador"
                Label006.Text = "Código Acesso"
                Label007.Text = "Senha Acesso"
                Label008.Text = "Vias"
                llbl001.Text = "Grupo de Produtos"

                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "URL", TextBox001.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Publicacao WS", TextBox002.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Cadastra Cartoes", TextBox003.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "URL Token", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Operador", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Codigo Acesso", TextBox006.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Senha Acesso", TextBox007.Text, ProPublicas.ConfiguracaoEnum.Geral, "")
                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Vias", TextBox008.Text, ProPublicas.ConfiguracaoEnum.Geral, "")

                ' All eight numbered fields are in use; this is the only case that reaches
                ' TextBox006 to TextBox008.
                Call Visivel(8, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir
                llbl001.Visible = True
                llbl001.Enabled = Not bExibir

            Case "U" ' UltraCard Adminstradora e Terminal
                Dim oDados As New clsUltraCard.WS.WSCfg01

                sPBM_Base = "UltraCard"

                ' Codes U and O both use clsUltraCard and differ only in this section name. It is
                ' stored in the shared field before BuscarDadosWS and also passed as its argument.
                ' The field keeps whatever value the last caller wrote.
                clsUltraCard._sSecaoCfg = sPBM_Base

                Label001.Text = "URL"
                Label002.Text = "Nome Administradora"
                Label003.Text = "Codigo Estabelecimento"
                Label004.Text = "Senha Estabelecimento"
                Label005.Text = "Vias"
                llbl001.Text = "Grupo de Produtos"

                clsUltraCard.BuscarDadosWS(Me, oDados, sPBM_Base, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "R")
                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sNomeAdministradora
                TextBox003.Text = oDados.sCodigoEstabelecimento
                TextBox004.Text = oDados.sSenhaEstabelecimento

                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Vias", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, "")

                Call Visivel(5, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir
                llbl001.Visible = True
                llbl001.Enabled = Not bExibir

            Case "O"
                ' Same as U without the administrator name, so the fields shift up by one: the
                ' establishment code goes to TextBox002, the password to TextBox003 and Vias to
                ' TextBox004. GravarDados fills the administrator name with the section name
                ' itself.
                Dim oDados As New clsUltraCard.WS.WSCfg01

                sPBM_Base = "Omega"

                clsUltraCard._sSecaoCfg = sPBM_Base

                Label001.Text = "URL"
                Label002.Text = "Codigo Estabelecimento"
                Label003.Text = "Senha Estabelecimento"
                Label004.Text = "Vias"
                llbl001.Text = "Grupo de Produtos"

                clsUltraCard.BuscarDadosWS(Me, oDados, sPBM_Base, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "R")
                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sCodigoEstabelecimento
                TextBox003.Text = oDados.sSenhaEstabelecimento

                RetornaInf(CfgPbmPublic._dtDados, sPBM_Base, "Vias", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, "")

                Call Visivel(4, bExibir)
                TextBox003.Visible = True
                TextBox003.Enabled = Not bExibir
                llbl001.Visible = True
                llbl001.Enabled = Not bExibir

            Case Else
                ' Unknown or empty codes hide every numbered field. Because Visivel is called with
                ' bExibir True, the selector stays enabled, so F12 on such a PBM never enters edit
                ' mode.
                Call Visivel(0, True)

        End Select

        ' The snapshot is taken in both modes, so edit mode starts from the same snapshot the view
        ' showed and only later typing counts as a change.
        _sGuardaDados = MontaDadosString()

    End Sub

    ''' <summary>
    ''' Runs the action behind llbl001 for the selected PBM. Code F opens the sellers dialog, and
    ''' codes B, U and O open FormAguarde for the product-group function; the other codes only
    ''' assign sPBM_Base and return. After each dialog the configuration table is reloaded, so later
    ''' redraws read it as it stands after the dialog.
    ''' </summary>
    Private Sub Executar_llbl001()
        Dim sPBM As String = ""
        Dim sPBM_Base As String = ""

        ' The only caller is llbl001_LinkClicked, which requires non-empty selector text in edit
        ' mode, so a PBM is selected here.
        sPBM = PBMComboBox.SelectedValue.ToString
        Dim sDescr As String = PBMComboBox.Text.Trim

        Select Case sPBM

            Case "M"
                sPBM_Base = "ElloMais"

            Case "E"
                sPBM_Base = "EPHARMA"

            Case "F"
                sPBM_Base = "Farmacia Popular"

                Try
                    Dim fPBMFPVendedores As New FormPBMFPVendedores
                    ' The dialog is modal, so the reload below runs only after it closes. Dispose
                    ' is called explicitly because a form shown with ShowDialog is not disposed
                    ' when it closes.
                    fPBMFPVendedores.ShowDialog(Me)
                    fPBMFPVendedores.Dispose()
                    _oCAD.ListarConfiguracao(CfgPbmPublic._dtDados, Me)

                Catch ex As Exception
                    ' Rethrown unchanged; llbl001_LinkClicked shows the message.
                    Throw
                End Try

            Case "N"
                sPBM_Base = "FuncionalCard"

            Case "S"
                sPBM_Base = "PREVSAUDE"

            Case "D"
                sPBM_Base = clsPrevSaudeWS._sSecaoCfg

            Case "T"
                sPBM_Base = "TRANSACTION"

            Case "4"
                sPBM_Base = "VIDALINK"


            Case "B"

                sPBM_Base = "WSConvenio"

                Try
                    Dim _oConvenioE As ClassPBM.Solicitacao
                    Dim _oConvenioR As ClassPBM.ConfirmacaoAutorizacao

                    _oConvenioE = New ClassPBM.Solicitacao
                    _oConvenioR = New ClassPBM.ConfirmacaoAutorizacao

                    ' The request carries the terminal and the logged-in user. The response starts
                    ' as not OK with an empty message, and FormAguarde receives both objects.
                    _oConvenioE.sCodTerminal = CfgPbmPublic._sTerminal
                    _oConvenioE.sCodVendedorSistema = ProPublicas.sUser

                    _oConvenioR.bTrnOk = False
                    _oConvenioR.sMsg = ""

                    Dim fAg As FormAguarde
                    ' _sPBM 'B', the product-group function name taken from the enum, and
                    ' _sQuemChama 'M' select what FormAguarde runs. The response is read back from
                    ' _strResposta after the dialog closes.
                    fAg = New FormAguarde With {._sPBM = "B", ._sFuncoes = clsWSConvenio.enumWSConvenio_ADM.Grupos_de_Produtos.ToString, ._sQuemChama = "M", ._strEnvio = _oConvenioE, ._strResposta = _oConvenioR}
                    fAg.ShowDialog(Me)
                    _oConvenioR = fAg._strResposta
                    fAg.Dispose()
                    _oCAD.ListarConfiguracao(CfgPbmPublic._dtDados, Me)

                Catch ex As Exception
                    Throw
                End Try

            ' U and O share this branch. They differ in the section name stored in
            ' clsUltraCard._sSecaoCfg before FormAguarde runs, and _sPBM passes the actual code.
            Case "U", "O"
                If sPBM = "O" Then
                    sPBM_Base = "Omega"
                Else
                    sPBM_Base = "UltraCard"
                End If


                clsUltraCard._sSecaoCfg = sPBM_Base

                Try
                    Dim _oUltraCardE As ClassPBM.Solicitacao
                    Dim _oUltraCardR As ClassPBM.ConfirmacaoAutorizacao

                    _oUltraCardE = New ClassPBM.Solicitacao
                    _oUltraCardR = New ClassPBM.ConfirmacaoAutorizacao

                    _oUltraCardE.sCodTerminal = CfgPbmPublic._sTerminal
                    _oUltraCardE.sCodVendedorSistema = ProPublicas.sUser

                    _oUltraCardR.bTrnOk = False
                    _oUltraCardR.sMsg = ""

                    Dim fAg As FormAguarde
                    fAg = New FormAguarde With {._sPBM = sPBM, ._sFuncoes = clsUltraCard.enumUltraCard_ADM.Grupos_de_Produtos.ToString, ._sQuemChama = "M", ._strEnvio = _oUltraCardE, ._strResposta = _oUltraCardR}
                    fAg.ShowDialog(Me)
                    _oUltraCardR = fAg._strResposta
                    fAg.Dispose()
                    _oCAD.ListarConfiguracao(CfgPbmPublic._dtDados, Me)

                Catch ex As Exception
                    Throw
                End Try


            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Cancels every close request, including the title-bar button, until F9 sets _bClose in view
    ''' mode.
    ''' </summary>
    Private Sub FormConfigPBM_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not _bClose Then e.Cancel = True

    End Sub

    ''' <summary>
    ''' Order matters here. _oCAD must exist before CarregaCombo uses it, and Visivel(0, True) hides
    ''' all numbered fields first, so nothing stale shows if the PBM list is empty.
    ''' </summary>
    Private Sub FormConfigPBM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _oCAD = New CadastrarDadosPBM
        _bClose = False

        Iniciar()

        Call Visivel(0, True)
        Call CarregaCombo()
    End Sub

    ''' <summary>
    ''' Writes the fields of the selected PBM back with the section names, keys, positions and
    ''' scopes that DesenharTela reads. It uses ProPublicas.Configuracao in mode 'W' with the store
    ''' code; for the credentials of C, D, U and O it uses the class's BuscarDados call in mode 'W'.
    ''' Text goes to Configuracao untrimmed but is trimmed into the credential objects. Codes with
    ''' no case write nothing, yet the configuration table is still reloaded at the end.
    ''' </summary>
    Private Sub GravarDados()
        Dim sPBM As String = ""
        Dim sPBM_Base As String = ""
        Dim sSecao As String = ""
        Dim sDescr As String = ""
        Dim sCampo As String = ""

        sPBM = PBMComboBox.SelectedValue.ToString
        sDescr = PBMComboBox.Text.Trim

        Select Case sPBM
            Case "M"
                sSecao = "ElloMais"

                ProPublicas.Configuracao(Me, sSecao, "URL", TextBox001.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Token", TextBox002.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Usuario", TextBox003.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Vias", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "E"
                sSecao = "EPHARMA"

                ProPublicas.Configuracao(Me, sSecao, "ENVIO", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "RESPOSTA", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "TIMEOUT", TextBox003.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "F"
                sSecao = "Farmacia Popular"

                ' The promotion is taken from ComboBox001's 'COD-DSC' text through RetString with
                ' '-' and index 1, then trimmed. For the blank first item the text is empty.
                sPBM_Base = Publicas.objSTR.RetString(ComboBox001.Text.ToString, "-", 1).Trim

                ProPublicas.Configuracao(Me, sSecao, "Usuario Farmacia", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Senha Farmacia", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Promocao", sPBM_Base, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "URL", TextBox004.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Vias", TextBox005.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "N"
                sSecao = "FuncionalCard"

                ProPublicas.Configuracao(Me, sSecao, "RESPOSTA", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "C"
                Dim oDados As New clsFuncionalCardWS.WC.WSCfg

                ' For C, the credentials object is filled from the fields and written by
                ' BuscarDadosWC with mode 'W'; only Vias goes through Configuracao.
                sSecao = clsFuncionalCardWS._sSecaoCfg

                oDados.sURL = TextBox001.Text.Trim
                oDados.sUsuario = TextBox002.Text.Trim
                oDados.sSenha = TextBox003.Text.Trim

                clsFuncionalCardWS.BuscarDadosWC(Me, oDados, sSecao, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

                ProPublicas.Configuracao(Me, sSecao, "Vias", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "S"
                sSecao = "PREVSAUDE"

                ProPublicas.Configuracao(Me, sSecao, "ENVIO", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "RESPOSTA", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "TIMEOUT", TextBox003.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "D"
                Dim oDados As New clsPrevSaudeWS.WC.WSCfg

                sSecao = clsPrevSaudeWS._sSecaoCfg

                oDados.sURL = TextBox001.Text.Trim
                oDados.sUsuario = TextBox002.Text.Trim
                oDados.sSenha = TextBox003.Text.Trim
                oDados.sToken = TextBox004.Text.Trim

                clsPrevSaudeWS.BuscarDadosWC(Me, oDados, sSecao, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

                ProPublicas.Configuracao(Me, sSecao, "Vias", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "T"
                sSecao = "TRANSACTION"

                ProPublicas.Configuracao(Me, sSecao, "Caminho", TextBox001.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "ArqOpera", TextBox002.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "ENVIO", TextBox003.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "RESPOSTA", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "TRACE", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "4"
                sSecao = "VIDALINK"

                ProPublicas.Configuracao(Me, sSecao, "ENVIO", TextBox001.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "RESPOSTA", TextBox002.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "TIMEOUT", TextBox003.Text, ProPublicas.ConfiguracaoEnum.EstacaoTrabalho, CfgPbmPublic._sTerminal, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "B"
                sSecao = "WSConvenio"

                ProPublicas.Configuracao(Me, sSecao, "URL", TextBox001.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Publicacao WS", TextBox002.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Cadastra Cartoes", TextBox003.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "URL Token", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Operador", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Codigo Acesso", TextBox006.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Senha Acesso", TextBox007.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
                ProPublicas.Configuracao(Me, sSecao, "Vias", TextBox008.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "U"
                Dim oDados As New clsUltraCard.WS.WSCfg01

                sSecao = "UltraCard"

                ' Set before BuscarDadosWS, as in DesenharTela, so the shared section name matches
                ' the PBM being saved.
                clsUltraCard._sSecaoCfg = sSecao

                oDados.sURL = TextBox001.Text.Trim
                oDados.sNomeAdministradora = TextBox002.Text.Trim
                oDados.sCodigoEstabelecimento = TextBox003.Text.Trim
                oDados.sSenhaEstabelecimento = TextBox004.Text.Trim

                clsUltraCard.BuscarDadosWS(Me, oDados, sSecao, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

                ProPublicas.Configuracao(Me, sSecao, "Vias", TextBox005.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

            Case "O"
                Dim oDados As New clsUltraCard.WS.WSCfg01

                sSecao = "Omega"

                clsUltraCard._sSecaoCfg = sSecao

                oDados.sURL = TextBox001.Text.Trim
                ' O has no administrator field on screen, so the section name itself is written as
                ' the administrator name.
                oDados.sNomeAdministradora = sSecao
                oDados.sCodigoEstabelecimento = TextBox002.Text.Trim
                oDados.sSenhaEstabelecimento = TextBox003.Text.Trim

                clsUltraCard.BuscarDadosWS(Me, oDados, sSecao, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

                ProPublicas.Configuracao(Me, sSecao, "Vias", TextBox004.Text, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")

        End Select

        ' This reload lets the view-mode DesenharTela that F12 runs next read the saved values
        ' instead of those loaded before the edit.
        _oCAD.ListarConfiguracao(CfgPbmPublic._dtDados, Me)
    End Sub

    ''' <summary>
    ''' Joins the trimmed text of all eight fields and ComboBox001, each followed by a tab, into one
    ''' string that is used only for change detection. Hidden fields are included, which is why
    ''' DesenharTela clears them. For example, fields 'a' and ' b ' with the rest empty and a blank
    ''' combo give a, TAB, b, then seven more tabs. Because of Trim, adding only spaces to a field
    ''' does not count as a change.
    ''' </summary>
    Private Function MontaDadosString() As String
        Dim sRetorno As String = ""

        sRetorno = sRetorno & _
            TextBox001.Text.Trim & vbTab & _
            TextBox002.Text.Trim & vbTab & _
            TextBox003.Text.Trim & vbTab & _
            TextBox004.Text.Trim & vbTab & _
            TextBox005.Text.Trim & vbTab & _
            TextBox006.Text.Trim & vbTab & _
            TextBox007.Text.Trim & vbTab & _
            TextBox008.Text.Trim & vbTab & _
            ComboBox001.Text.ToString.Trim & vbTab

        Return sRetorno
    End Function

    ''' <summary>
    ''' Every selection change redraws in view mode. F9 and F12 also call this handler directly to
    ''' leave edit mode.
    ''' </summary>
    Private Sub PBMComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PBMComboBox.SelectedIndexChanged
        DesenharTela(PBMComboBox.SelectedIndex, True)
    End Sub

    ''' <summary>
    ''' Looks up a promotion code in dtDados and, if found, returns True with sValor set to
    ''' 'COD-DSC' from the first matching row; otherwise sValor is empty and the result is False.
    ''' sCodigo is ByVal, so DesenharTela can pass the same variable for both parameters: the code
    ''' is copied in before sValor is cleared. A blank code matches only rows whose code is blank.
    ''' </summary>
    Private Function RetornaPromocao(dtDados As DataTable, sCodigo As String, ByRef sValor As String) As Boolean
        Dim bOK As Boolean = False
        Try
            sValor = ""
            Dim _DRR() As DataRow = dtDados.Select("cod_promocao = '" & sCodigo & "' ")

            If _DRR IsNot Nothing AndAlso _DRR.Length > 0 Then
                bOK = True
                sValor = _DRR(0).Item("COD_PROMOCAO").ToString & "-" & _DRR(0).Item("DSC_PROMOCAO").ToString
            End If

        Catch ex As Exception
            ' Errors, including a table that is Nothing, are rethrown with the method name
            ' prefixed.
            Throw New Exception("RetornaPromocao - " & vbNewLine & _
                                ex.Message)
        End Try
        Return bOK
    End Function

    Private Sub ShapeContainer1_Load(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Overwrites the selected PBM's fields with default values without saving; the user must still
    ''' press F12 to store them. It is reachable only through llblValorPadrao, which Visivel enables
    ''' together with Label001, so only in edit mode. Fields a PBM has no default for keep their
    ''' current text.
    ''' </summary>
    Private Sub ValoresDefault()
        Dim sPBM As String = ""
        Dim sPBM_Base As String = ""
        Dim sDescr As String = ""

        sPBM = PBMComboBox.SelectedValue.ToString
        sDescr = PBMComboBox.Text.Trim

        Select Case sPBM
            Case "M"
                TextBox001.Text = "https://appgrupoellomais.com/api/ello/v01/fidelidade/pvt/"
                TextBox002.Text = ""
                TextBox003.Text = "1"
                ' When the relative file exists two directories above the current directory,
                ' alternate values are filled in. Otherwise the token field stays empty.
                If System.IO.File.Exists("..\..\FormEvteVik.vb") Then TextBox002.Text = "<TOKEN_HOMOLOGACAO>"
                TextBox004.Text = "2"

            Case "E"
                TextBox001.Text = "c:\e-Pharma\ENV\" ' Envio
                TextBox002.Text = "c:\e-Pharma\REC\" ' Resposta
                TextBox003.Text = "90" ' TimeOut

            Case "F"
                If System.IO.File.Exists("..\..\FormEvteVik.vb") Then
                    TextBox004.Text = "https://farmaciapopular-autorizador-homologacao.saude.gov.br/"
                Else
                    TextBox004.Text = "https://farmaciapopular-autorizador.saude.gov.br/"
                End If
                ' The service path is appended to whichever base was chosen above, so both bases
                ' end in the same path.
                TextBox004.Text = TextBox004.Text & "farmaciapopular-autorizador/services/ServicoSolicitacaoWS?wsdl"
                TextBox005.Text = "2" ' Vias

            Case "N"
                TextBox001.Text = "c:\Funcional\Log\"


            Case "C"
                Dim oDados As New clsFuncionalCardWS.WC.WSCfg

                ' C, D, U and O take their defaults from their service classes' Default calls;
                ' only Vias is set here.
                clsFuncionalCardWS.DefaultDadosWC(oDados)

                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sUsuario
                TextBox003.Text = oDados.sSenha
                TextBox004.Text = "2"

            Case "S"
                TextBox001.Text = "c:\PSC\Public\PDVs\In\" ' Envio
                TextBox002.Text = "c:\PSC\Public\PDVs\Out\" ' Resposta
                TextBox003.Text = "90" ' TimeOut

            Case "D"
                Dim oDados As New clsPrevSaudeWS.WC.WSCfg

                clsPrevSaudeWS.DefaultDadosWC(oDados)

                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sUsuario
                TextBox003.Text = oDados.sSenha
                TextBox004.Text = oDados.sToken
                TextBox005.Text = "2"

            Case "T"
                TextBox001.Text = "C:\TRNCENTR\" 'Caminho da Instalação
                TextBox002.Text = "TcTb_opr.txt" 'Arquivo Operadora
                TextBox003.Text = "C:\TRNCENTR\REQ\" 'Envio
                TextBox004.Text = "C:\TRNCENTR\RESP\" 'Resposta
                TextBox005.Text = "S" 'Trace - Log

            Case "4"
                ' The paths embed the terminal code. For terminal 07 the send folder becomes
                ' \pdv-07\Envio\ and the reply folder \pdv-07\Resposta\.
                TextBox001.Text = "\pdv-" & CfgPbmPublic._sTerminal & "\Envio\" ' Envio
                TextBox002.Text = "\pdv-" & CfgPbmPublic._sTerminal & "\Resposta\" ' Resposta
                TextBox003.Text = "90" ' TimeOut

            Case "B"
                TextBox001.Text = "http://convenio.bigconecta.com.br/" 'URL
                TextBox002.Text = "wpegaautor/wsconvenio.asmx" 'Publicação WS
                TextBox003.Text = "webestabelecimentos/estprogdesc.aspx" 'Cadastrar Cartões
                TextBox004.Text = "http://www.bigsistemas.com.br/token.php" 'Token
                TextBox005.Text = "WELSAREL [1.0]" 'Operador
                If System.IO.File.Exists("..\..\FormEvteVik.vb") Then
                    TextBox006.Text = "<CODIGO_ACESSO>" 'Código Acesso
                    TextBox007.Text = "<SENHA_ACESSO>" 'Senha Acesso
                End If
                TextBox008.Text = "2" ' Vias

            Case "U" ' UltraCard Adminstradora e Terminal
                Dim oDados As New clsUltraCard.WS.WSCfg01

                ' The section name is set before DefaultDadosWS, as in the other U and O paths, so
                ' the shared field matches this PBM.
                clsUltraCard._sSecaoCfg = "UltraCard"

                clsUltraCard.DefaultDadosWS(oDados)

                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sNomeAdministradora
                TextBox003.Text = oDados.sCodigoEstabelecimento
                TextBox004.Text = oDados.sSenhaEstabelecimento
                TextBox005.Text = "2"

            Case "O"
                Dim oDados As New clsUltraCard.WS.WSCfg01

                clsUltraCard._sSecaoCfg = "Omega"

                clsUltraCard.DefaultDadosWS(oDados)

                TextBox001.Text = oDados.sURL
                TextBox002.Text = oDados.sCodigoEstabelecimento
                TextBox003.Text = oDados.sSenhaEstabelecimento
                TextBox004.Text = "2"

        End Select

    End Sub

    ''' <summary>
    ''' Shows and enables the numbered controls for a PBM with iNivel fields. The number comes from
    ''' the control name with its type prefix removed, so Label004 gives 4, and Integer.TryParse
    ''' leaves 0 for names without a number. Numbered labels and text boxes are visible when their
    ''' number is between 1 and iNivel and are enabled when bExibir is False; unnumbered ones are
    ''' visible only when iNivel &gt; 1. TextBox003, numbered link labels and numbered combos are
    ''' always hidden. For example, Visivel(4, False) shows Label001 to Label004 and TextBox001, 002
    ''' and 004, enabled, and disables PBMComboBox.
    ''' </summary>
    Private Sub Visivel(ByVal iNivel As Integer, ByVal bExibir As Boolean)
        Dim Controle As Control
        Dim sTipoControle As String = ""
        Dim [iN] As Integer = -1

        For Each Controle In Me.Controls
            sTipoControle = Controle.GetType.ToString
            If Controle.GetType Is GetType(System.Windows.Forms.Label) Then
                ' The PBM caption and the frame lines keep their state whatever the level.
                If CType(Controle, Label).Name.ToLower <> "labelpbm" AndAlso CType(Controle, Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) = -1 Then
                    sTipoControle = CType(Controle, Label).Name.ToLower.Replace("label", "")
                    Integer.TryParse(sTipoControle, [iN])
                    If [iN] > 0 Then
                        ' iNivel 0 hides every numbered label. Otherwise, with iNivel 4, Label005
                        ' is hidden and Label003 shown.
                        CType(Controle, Label).Visible = Not (iNivel < 1 OrElse [iN] > iNivel)
                        CType(Controle, Label).Enabled = Not bExibir
                    Else
                        CType(Controle, Label).Visible = iNivel > 1
                    End If
                End If
            ElseIf Controle.GetType Is GetType(System.Windows.Forms.LinkLabel) Then
                sTipoControle = CType(Controle, LinkLabel).Name.ToLower.Replace("llbl", "")
                Integer.TryParse(sTipoControle, [iN])
                If [iN] > 0 Then
                    CType(Controle, LinkLabel).Visible = False
                    CType(Controle, LinkLabel).Enabled = False
                End If
            ElseIf sTipoControle.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                sTipoControle = CType(Controle, TextBox).Name.ToLower.Replace("textbox", "")
                Integer.TryParse(sTipoControle, [iN])
                If [iN] <> 3 Then


                    If [iN] > 0 Then
                        CType(Controle, TextBox).Visible = Not (iNivel < 1 OrElse [iN] > iNivel)
                        CType(Controle, TextBox).Enabled = Not bExibir
                    Else
                        CType(Controle, TextBox).Visible = iNivel > 1
                    End If
                Else

                    CType(Controle, TextBox).Visible = False
                    CType(Controle, TextBox).Enabled = False

                End If
            ElseIf sTipoControle.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If Not CType(Controle, ComboBox).Name.ToLower = "pbmcombobox" Then
                    sTipoControle = CType(Controle, ComboBox).Name.ToLower.Replace("combobox", "")
                    Integer.TryParse(sTipoControle, [iN])
                    If [iN] > 0 Then
                        CType(Controle, ComboBox).Visible = False
                        CType(Controle, ComboBox).Enabled = False
                    Else
                        CType(Controle, ComboBox).Visible = iNivel > 1
                    End If
                Else
                    ' View mode always enables the selector. Edit mode disables it for any PBM
                    ' with fields, and F9, F12 and llbl001 read that Enabled flag to tell the two
                    ' modes apart.
                    If Not bExibir Then
                        CType(Controle, ComboBox).Enabled = iNivel <= 0
                    Else
                        CType(Controle, ComboBox).Enabled = True
                    End If
                End If

            End If
        Next

        ' The defaults link follows Label001, so it is usable only in edit mode for a PBM that has
        ' at least one field.
        llblValorPadrao.Visible = Label001.Visible
        llblValorPadrao.Enabled = Label001.Enabled

    End Sub

    Private Sub FormConfigPBM_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' 120 and 123 are the key codes of F9 and F12; KeyPreview routes them here from any
        ' control.
        Select Case e.KeyValue
            Case 120 'KeyCodes.F9
                F9Button_Click(sender, New EventArgs)

            Case 123 ' KeyCodes.F12
                F12Button_Click(sender, New EventArgs)

        End Select
    End Sub

    Private Sub PBMComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PBMComboBox.KeyDown
        ' Enter in the selector acts as F12, so choosing a PBM and pressing Enter enters edit
        ' mode. e is passed as Nothing, and F12Button_Click does not read it.
        Select Case e.KeyValue
            Case 13 ' KeyCodes.Enter
                F12Button_Click(sender, Nothing)

        End Select
    End Sub

    ''' <summary>
    ''' In view mode (selector enabled) this closes the form, setting _bClose first so FormClosing
    ''' lets the close through. In edit mode it returns to view mode, asking for confirmation only
    ''' when MontaDadosString differs from the snapshot; answering No, the default button, keeps the
    ''' user editing. Both buttons are disabled while it runs, and the Enabled check at the top
    ''' drops repeated calls from the key handler.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If Not F9Button.Enabled Then Exit Sub
            F9Button.Enabled = False
            F12Button.Enabled = False
            If PBMComboBox.Enabled Then ' Nao esta Alterando
                _bClose = True
                Close()
            Else
                Dim iOpc As DialogResult
                iOpc = DialogResult.Yes

                If _sGuardaDados <> MontaDadosString() Then
                    iOpc = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & vbCr & _
                                           "Confirma ?", "Atenção", _
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                End If

                F9Button.Enabled = True
                F12Button.Enabled = True

                If iOpc = DialogResult.Yes Then
                    PBMComboBox_SelectedIndexChanged(sender, Nothing)
                    PBMComboBox.Focus()
                    PBMComboBox.Select()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, _
                            "Erro F9Button_Click", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = True

        End Try
    End Sub

    ''' <summary>
    ''' In view mode with a PBM chosen, this redraws the same PBM in edit mode. In edit mode it
    ''' saves through GravarDados only when the fields differ from the snapshot, then returns to
    ''' view mode through the selection handler, which redraws from the reloaded table and takes a
    ''' fresh snapshot. An empty selector does nothing, and Finally re-enables both buttons even
    ''' after an error.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If Not F12Button.Enabled Then Exit Sub
            F9Button.Enabled = False
            F12Button.Enabled = False

            If Not PBMComboBox.Text.Trim = "" AndAlso PBMComboBox.Enabled Then     ' Nao esta Alterando
                DesenharTela(PBMComboBox.SelectedIndex, False)
            ElseIf Not PBMComboBox.Text.Trim = "" Then
                If _sGuardaDados <> MontaDadosString() Then
                    GravarDados()
                End If

                PBMComboBox_SelectedIndexChanged(sender, Nothing)
                PBMComboBox.Focus()
                PBMComboBox.Select()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, _
                            "Erro F12Button_Click", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Acts only in edit mode (selector disabled) with a PBM chosen; in view mode the first branch
    ''' is empty, so the click does nothing. The link and both buttons are disabled for the duration
    ''' and re-enabled in Finally.
    ''' </summary>
    Private Sub llbl001_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llbl001.LinkClicked
        Try
            If Not llbl001.Enabled Then Exit Sub
            llbl001.Enabled = False
            F9Button.Enabled = False
            F12Button.Enabled = False

            If Not PBMComboBox.Text.Trim = "" AndAlso PBMComboBox.Enabled Then     ' Nao esta Alterando
            ElseIf Not PBMComboBox.Text.Trim = "" Then

                Executar_llbl001()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, _
                            "Erro llbl001_LinkClicked", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            llbl001.Enabled = True
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try

    End Sub

    Private Sub llblValorPadrao_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblValorPadrao.LinkClicked
        ValoresDefault()
    End Sub

    ''' <summary>
    ''' Reads the PBM list, configuration, promotions and sellers into DataTables through the shared
    ''' _oComando, _oConexao and _oAdo. Each method sets its ByRef table to Nothing and then to a
    ''' new table before reading, so after the read starts the caller holds a table even if no rows
    ''' came back. Exceptions are rethrown unchanged.
    ''' </summary>
    Public Class CadastrarDadosPBM

        ''' <summary>
        ''' Returns True only when ProPublicas.VerDadosInicial succeeds and the read yields at least
        ''' one row. Otherwise dtPBMs is Nothing (the check failed) or an empty table. CarregaCombo
        ''' calls it first, and the other methods reuse the _oConexao handed to VerDadosInicial
        ''' here.
        ''' </summary>
        Public Function ListarPBM(ByRef dtPBMs As DataTable, ByVal wMe As Windows.Forms.IWin32Window) As Boolean
            Dim sMsg As New String(String.Empty)
            Dim bOK As Boolean = False

            dtPBMs = Nothing
            Try
                If ProPublicas.VerDadosInicial(wMe, _strServer, _oConexao, False, False, sMsg) Then
                    _oComando = New GenericCommand
                    _oComando.Connection = _oConexao

                    dtPBMs = New DataTable

                    _oComando.CommandText = TorneRia.ComandoTxt.PBM("'A'", "", "")

                    bOK = (_oAdo.GenericReadSql(dtPBMs, _oComando, "PBMS") AndAlso dtPBMs.Rows.Count > 0)
                End If

            Catch ex As Exception
                Throw
            End Try

            Return bOK

        End Function

        ''' <summary>
        ''' Returns True unless the read throws, because the result of GenericReadSql is not used. A
        ''' failed or empty read leaves an empty table in the caller's variable, and the next redraw
        ''' reads that table.
        ''' </summary>
        Public Function ListarConfiguracao(ByRef dtDados As DataTable, ByVal wMe As Windows.Forms.IWin32Window) As Boolean
            dtDados = Nothing
            Try
                _oComando = New GenericCommand
                _oComando.Connection = _oConexao

                dtDados = New DataTable

                _oComando.CommandText = ClassComando.Configuracao(ProPublicas.sCodLoja)

                _oAdo.GenericReadSql(dtDados, _oComando, "TB_CONFIGURACAO")

                Return True
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Selects the store's promotions for the company's billing date, converted by DToS. It
        ''' returns True only when at least one row comes back, though CarregaCombo tests the table
        ''' rather than this result.
        ''' </summary>
        Public Function ListarPromocoes(ByRef dtDados As DataTable, ByVal wMe As Windows.Forms.IWin32Window) As Boolean
            Dim bOK As Boolean = False

            dtDados = Nothing
            Try
                _oComando = New GenericCommand
                _oComando.Connection = _oConexao

                dtDados = New DataTable

                _oComando.CommandText = ClassComando.Promocao(CfgPbmPublic._oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")), ProPublicas.sCodLoja)

                bOK = (_oAdo.GenericReadSql(dtDados, _oComando, "TB_PROMOCOES") AndAlso dtDados.Rows.Count > 0)
            Catch ex As Exception
                Throw
            End Try
            Return bOK
        End Function

        ''' <summary>
        ''' Reads the store's sellers, ordered by the column named in sCampoOrdem, and returns True
        ''' only when rows are returned.
        ''' </summary>
        Public Function ListarVendedores(ByRef dtDados As DataTable, _
                                         ByVal wMe As Windows.Forms.IWin32Window, _
                                         sCampoOrdem As String) As Boolean

            Dim sMsg As New String(String.Empty)
            Dim bOK As Boolean = False

            dtDados = Nothing
            Try
                _oComando = New GenericCommand
                _oComando.Connection = _oConexao

                dtDados = New DataTable

                _oComando.CommandText = ClassComando.SelectVendedores(ProPublicas.sCodLoja, _
                                                                      sCampoOrdem)

                bOK = (_oAdo.GenericReadSql(dtDados, _oComando, "TB_USUARIO_SISTEMA") AndAlso dtDados.Rows.Count > 0)

            Catch ex As Exception
                Throw
            End Try
            Return bOK
        End Function


    End Class

End Class
