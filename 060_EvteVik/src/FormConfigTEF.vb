' Provides a form for viewing and editing the file-exchange settings of each active TEF entry, or
' the single address setting of the VPOSPIX entry, for the current store and terminal. On load,
' CfgTefPublic is reset and the combo is filled from the TEF list. Choosing an entry draws its
' settings read-only from the cached configuration table. F12 or Enter switches to edit mode, and
' a second F12 saves any changes and returns to view mode. F9 abandons an edit after confirmation,
' or closes the form when no edit is open. The enabled state of TEFComboBox serves as the mode
' flag throughout.
Imports Auxiliares
Imports Conexao

Public Class FormConfigTEF
    Public Class CadastrarDadosTEF
        Public Function ListarTEF(ByRef dtTEFs As DataTable, ByVal wMe As IWin32Window) As Boolean
            Dim lstNomeParam As List(Of String)
            Dim lstValorParam As List(Of Object)
            Dim sXmlSaida As String = New String(String.Empty)
            ListarTEF = False
            dtTEFs = Nothing
            Try
                ' The query runs only when this check passes. Otherwise the function returns False
                ' with dtTEFs still Nothing, and CarregaCombo skips filling the combo.
                If Almevik.ProPublicas.VerDadosInicial(wMe, CfgTefPublic._strServer, CfgTefPublic._oConexao, False, False, sXmlSaida, False, True, False, Auxiliar.TipoConexao.Local, False) Then
                    lstNomeParam = New List(Of String)
                    lstValorParam = New List(Of Object)
                    lstNomeParam.Add("@codloja") : lstValorParam.Add(Nothing)
                    lstNomeParam.Add("@statustef") : lstValorParam.Add("A")
                    CfgTefPublic._oComando = New GenericCommand
                    CfgTefPublic._oComando.Connection = CfgTefPublic._oConexao
                    CfgTefPublic._oComando.CommandText = Almevik.StringConexao.SelectGerenciadorTEF("S;")

                    With CfgTefPublic._oComando.Parameters
                        .Clear()
                        For iFor = 0 To lstNomeParam.Count - 1
                            ' Only @codloja with a Nothing value is substituted. Any other
                            ' parameter, or a @codloja given an explicit value, is passed through
                            ' unchanged.
                            If String.Compare(lstNomeParam(iFor), "@codloja", True) = 0 AndAlso lstValorParam(iFor) = Nothing Then lstValorParam(iFor) = Almevik.ProPublicas.sCodLoja
                            .AddWithValue(lstNomeParam(iFor), lstValorParam(iFor))
                        Next
                    End With
                    ' AndAlso stops the row count from being read when the read fails. A read that
                    ' succeeds but returns no rows still counts as failure.
                    ListarTEF = CfgTefPublic._oAdo.GenericReadSql(dtTEFs, CfgTefPublic._oComando, "TB_TEF", Nothing, True) AndAlso dtTEFs.Rows.Count > 0
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Reuses CfgTefPublic._oConexao without running the initial check itself. It relies on
        ''' ListarTEF having run first, which CarregaCombo ensures through AndAlso. GravarDados also
        ''' calls it after saving.
        ''' </summary>
        Public Function ListarConfiguracao(ByRef dtDados As DataTable, ByVal wMe As IWin32Window) As Boolean
            dtDados = Nothing
            Try
                CfgTefPublic._oComando = New GenericCommand
                CfgTefPublic._oComando.Connection = CfgTefPublic._oConexao
                dtDados = New DataTable
                CfgTefPublic._oComando.CommandText = LandeZaOn.Configuracao(Almevik.ProPublicas.sCodLoja)
                ' The Boolean result of the read is ignored. The function reports True whenever no
                ' exception is thrown, even if the table comes back empty.
                CfgTefPublic._oAdo.GenericReadSql(dtDados, CfgTefPublic._oComando, "TB_CONFIGURACAO", Nothing, True)
                ListarConfiguracao = True
            Catch ex As Exception
                ListarConfiguracao = False
                Throw
            End Try
        End Function
    End Class
    ''' <summary>
    ''' Holds state shared by the form and CadastrarDadosTEF. Iniciar must run before the first
    ''' query so each form load starts from fresh objects.
    ''' </summary>
    Public Class CfgTefPublic
        Public Shared _oAdo As New Conexao.ADOSeven.GenericSql
        Public Shared _oComando As GenericCommand
        Public Shared _oConexao As Object = New Object
        Public Shared _oData As New Auxiliares.Data
        Public Shared _strServer As Util.Server = Nothing
        Public Shared _dtDados As DataTable = Nothing
        Public Shared _dtTEFs As DataTable = Nothing
        Public Shared _sTerminal As String = ""
        '-------------------------------------------------------------------------
        Public Const GerenciadorPadrao As String = "D"
        Public Const ClienteSitef As String = "C"
        Public Const ConvCard As String = "V"
        ''' <summary>
        ''' Leaves _oData and _sTerminal untouched, so a terminal value set before the form loads
        ''' survives the reset.
        ''' </summary>
        Public Shared Sub Iniciar()
            _oAdo = New Conexao.ADOSeven.GenericSql
            _oComando = Nothing
            _oConexao = New Object
            _strServer = Nothing
            _dtDados = Nothing
            _dtTEFs = Nothing
        End Sub
        ''' <summary>
        ''' Returns the DSC_DESCRICAO of the first row whose cod_tef equals sCodigo. If nothing
        ''' matches, it returns False and sValor is empty.
        ''' </summary>
        Public Shared Function RetornaDescricao(ByVal dtDados As DataTable, ByVal sCodigo As String, ByRef sValor As String) As Boolean
            Dim bResult As Boolean = False
            Dim drDados() As DataRow
            Try
                sValor = ""
                drDados = dtDados.Select("cod_tef = '" & sCodigo & "'")
                If drDados IsNot Nothing AndAlso drDados.Length > 0 Then
                    bResult = True
                    sValor = drDados(0)("DSC_DESCRICAO").ToString
                End If
            Catch ex As Exception
                Throw New Exception("RetornaDescricao - " & vbNewLine & ex.Message)
            End Try
            Return bResult
        End Function
        ''' <summary>
        ''' Looks up a single setting by section, key, type and terminal, and returns the DSC_VALOR
        ''' of the first match. If nothing matches, sValor is empty and the result is False. Callers
        ''' here pass TextBox.Text ByRef, and VB copies the value back into the property after the
        ''' call.
        ''' </summary>
        Public Shared Function RetornaInf(ByVal dtDados As DataTable, ByVal sSecao As String, ByVal sChave As String, ByRef sValor As String, ByVal sTipo As String, ByVal sTerminal As String) As Boolean
            Dim bResult As Boolean = False
            Dim drDados() As DataRow
            Try
                sValor = ""
                ' DesenharTela passes the integer 2 as sTipo, which is converted to the text "2"
                ' in this filter.
                drDados = dtDados.Select("dsc_secao = '" & sSecao & "' and dsc_chave = '" & sChave & "' and flg_tipo = '" & sTipo & "' and cod_terminal = '" & sTerminal & "'")
                If drDados IsNot Nothing AndAlso drDados.Length > 0 Then
                    bResult = True
                    sValor = drDados(0)("DSC_VALOR").ToString
                End If
            Catch ex As Exception
                Throw New Exception("RetornaInf - " & vbNewLine & ex.Message)
            End Try
            Return bResult
        End Function
    End Class

    Public _dtPromocoes As DataTable = Nothing
    Dim _bClose As Boolean = False

    ''' <summary>
    ''' Tab-joined snapshot of the eight text boxes, taken each time DesenharTela finishes. F9 and
    ''' F12 compare it with MontaDadosString() to detect unsaved edits.
    ''' </summary>
    Dim _sGuardaDados As String = ""
    '------------------------------------------------------
    'Proc
    Private _oCAD As CadastrarDadosTEF
    '------------------------------------------------------
    '------------------------------------------------------
    Public Sub New()
        ' Chamada necessária para o Windows Form Designer.
        Me.InitializeComponent()
        '-----
        Dim sNome As String = ""
        ' KeyPreview lets FormConfigTEF_KeyDown see F9 and F12 before the focused control does.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Configurar TEFs"
        ' Fixes the designer size as the minimum. The anchors set below then let the fields
        ' stretch only when the form is enlarged.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        ' Anchors controls by their runtime type name. Text boxes and non-TEF combos stretch
        ' horizontally, while labels and buttons stay pinned. A label whose text is "tef" and
        ' TEFComboBox are also pinned to the top.
        For Each ofrm As Control In Me.Controls
            sNome = ofrm.GetType.ToString
            If ofrm.GetType Is GetType(Label) Then
                If CType(ofrm, Label).Text.ToLower = "tef" Then
                    CType(ofrm, Label).Anchor = AnchorStyles.Left Or AnchorStyles.Top
                Else
                    CType(ofrm, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf ofrm.GetType Is GetType(LinkLabel) Then
                CType(ofrm, LinkLabel).Anchor = AnchorStyles.Right
            ElseIf sNome.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(ofrm, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ElseIf sNome.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(ofrm, Button).Anchor = AnchorStyles.Left Or AnchorStyles.Top
            ElseIf sNome.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If CType(ofrm, ComboBox).Name.ToLower <> "tefcombobox" Then
                    CType(ofrm, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    CType(ofrm, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                End If
            End If
        Next
        ' These explicit anchors run after the loop so they override whatever the loop gave the
        ' border lines, the default-values link and the two action buttons.
        Me.llblValorPadrao.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Me.lblTopLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Me.lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.lblRightLine.Anchor = AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.lblMiddleLineTop.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
        Me.lblMiddleLineBottom.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom
    End Sub
    ''' <summary>
    ''' Fills the combo only if both the TEF list and the configuration load. Each item is written
    ''' as "COD_TEF-DSC_TEF". A blank first item is selected, which triggers SelectedIndexChanged
    ''' and leaves the screen with no fields showing.
    ''' </summary>
    Private Sub CarregaCombo()
        Try
            If _oCAD.ListarTEF(CfgTefPublic._dtTEFs, Me) AndAlso _oCAD.ListarConfiguracao(CfgTefPublic._dtDados, Me) Then
                Me.TEFComboBox.Items.Clear()
                Me.TEFComboBox.Items.Add("")
                For i1 = 0 To CfgTefPublic._dtTEFs.Rows.Count - 1
                    With CfgTefPublic._dtTEFs.Rows(i1)
                        Me.TEFComboBox.Items.Add(.Item("COD_TEF").ToString & "-" & .Item("DSC_TEF").ToString)
                    End With
                Next
                Me.TEFComboBox.SelectedIndex = 0
            End If
        Catch ex As Exception
            Throw New Exception("Erro CarregaCombo" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses RetString to take the pieces of the combo item on either side of "-". The first piece
    ''' picks the layout and the second forms the configuration section. For example, item "D-X"
    ''' gives code "D" and section "TEF X". When bExibir is True the fields are read-only; when
    ''' False they are editable and the combo is locked.
    ''' </summary>
    Private Sub DesenharTela(ByVal sTEF As String, ByVal bExibir As Boolean)
        Dim sNomeTef As String = ""
        Dim sNGM As String = ""
        Dim sDscTEF As String = ""
        sNomeTef = Auxiliares.Publicas.objSTR.RetString(sTEF, "-", 1).Trim
        sNGM = Auxiliares.Publicas.objSTR.RetString(sTEF, "-", 2).Trim
        sDscTEF = "TEF " & sNGM

        ' All eight boxes are cleared first, so a field with no stored value shows empty rather
        ' than the previous entry's value.
        Me.TextBox001.Text = ""
        Me.TextBox002.Text = ""
        Me.TextBox003.Text = ""
        Me.TextBox004.Text = ""
        Me.TextBox005.Text = ""
        Me.TextBox006.Text = ""
        Me.TextBox007.Text = ""
        Me.TextBox008.Text = ""
        ' File-exchange providers use four fields: send folder, response folder, file name and
        ' timeout. VPOSPIX uses only one, the service address.
        If sNomeTef = CfgTefPublic.ClienteSitef OrElse sNomeTef = CfgTefPublic.ConvCard OrElse sNomeTef = CfgTefPublic.GerenciadorPadrao Then
            Me.Label001.Text = "Envio"
            Me.Label002.Text = "Resposta"
            Me.Label003.Text = "Arquivo"
            Me.Label004.Text = "TimeOut"
            CfgTefPublic.RetornaInf(CfgTefPublic._dtDados, sDscTEF, "REQ", Me.TextBox001.Text, 2, CfgTefPublic._sTerminal)
            CfgTefPublic.RetornaInf(CfgTefPublic._dtDados, sDscTEF, "RESP", Me.TextBox002.Text, 2, CfgTefPublic._sTerminal)
            CfgTefPublic.RetornaInf(CfgTefPublic._dtDados, sDscTEF, "ARQUIVO", Me.TextBox003.Text, 2, CfgTefPublic._sTerminal)
            CfgTefPublic.RetornaInf(CfgTefPublic._dtDados, sDscTEF, "TIMER", Me.TextBox004.Text, 2, CfgTefPublic._sTerminal)
            ' Shows Label001–004 and TextBox001–004. Whether they are editable depends on bExibir.
            Visivel(4, bExibir)

        ElseIf Auxiliares.clsEnum.ToEnumFromDescription(Of Publicas.enumTEF)(sNomeTef) Then
            Select Case Auxiliares.clsEnum.ToEnumFromDescription(Of Publicas.enumTEF)(sNomeTef)
                Case Publicas.enumTEF.VPOSPIX
                    Me.Label001.Text = "URL"
                    CfgTefPublic.RetornaInf(CfgTefPublic._dtDados, sDscTEF, "URL", Me.TextBox001.Text, 2, CfgTefPublic._sTerminal)
                    Visivel(1, bExibir)
            End Select

        End If
        ' Taken after the stored values are loaded. As long as the user types nothing,
        ' MontaDadosString() matches this snapshot.
        Me._sGuardaDados = MontaDadosString()
    End Sub
    ''' <summary>
    ''' Blocks every close, including the window's close button, unless F9 has set _bClose while the
    ''' form is in selection mode.
    ''' </summary>
    Private Sub FormConfigTEF_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me._bClose = False Then
            e.Cancel = True
        End If
    End Sub
    Private Sub FormConfigTEF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me._oCAD = New CadastrarDadosTEF
        Me._bClose = False
        ' Must run before CarregaCombo because CarregaCombo assigns the shared command and tables
        ' that Iniciar resets.
        CfgTefPublic.Iniciar()
        CarregaCombo()
    End Sub
    ''' <summary>
    ''' Writes each visible field back under the same section and keys that DesenharTela reads from.
    ''' It then reloads _dtDados so the redraw that follows shows the saved values. An entry that
    ''' matches neither layout writes nothing.
    ''' </summary>
    Private Sub GravarDados(ByVal sTEF As String)
        Dim sNomeTef As String = ""
        Dim sNGM As String = ""
        Dim sDscTEF As String = ""
        sNomeTef = Auxiliares.Publicas.objSTR.RetString(sTEF, "-", 1).Trim
        sNGM = Auxiliares.Publicas.objSTR.RetString(sTEF, "-", 2).Trim
        sDscTEF = "TEF " & sNGM

        If sNomeTef = CfgTefPublic.ClienteSitef OrElse sNomeTef = CfgTefPublic.ConvCard OrElse sNomeTef = CfgTefPublic.GerenciadorPadrao Then

            Almevik.ProPublicas.Configuracao(Me, sDscTEF, "REQ", Me.TextBox001.Text, 2, CfgTefPublic._sTerminal, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
            Almevik.ProPublicas.Configuracao(Me, sDscTEF, "RESP", Me.TextBox002.Text, 2, CfgTefPublic._sTerminal, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
            Almevik.ProPublicas.Configuracao(Me, sDscTEF, "ARQUIVO", Me.TextBox003.Text, 2, CfgTefPublic._sTerminal, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
            Almevik.ProPublicas.Configuracao(Me, sDscTEF, "TIMER", Me.TextBox004.Text, 2, CfgTefPublic._sTerminal, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")

        ElseIf Auxiliares.clsEnum.ToEnumFromDescription(Of Publicas.enumTEF)(sNomeTef) Then
            Select Case Auxiliares.clsEnum.ToEnumFromDescription(Of Publicas.enumTEF)(sNomeTef)
                Case Publicas.enumTEF.VPOSPIX
                    Almevik.ProPublicas.Configuracao(Me, sDscTEF, "URL", Me.TextBox001.Text, 2, CfgTefPublic._sTerminal, Almevik.ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W")
            End Select
        End If
        ' Without this reload, the cached table would still hold the old values, and the view-mode
        ' redraw in F12Button_Click would show them.
        _oCAD.ListarConfiguracao(CfgTefPublic._dtDados, Me)
    End Sub
    ''' <summary>
    ''' Trims each box and ends every value with a tab, including the last. Eight empty boxes
    ''' therefore give eight tabs, and a change in any box changes the string.
    ''' </summary>
    Private Function MontaDadosString() As String
        Dim strRetorno As String = ""
        strRetorno &= (Me.TextBox001.Text.Trim & vbTab &
                        Me.TextBox002.Text.Trim & vbTab &
                        Me.TextBox003.Text.Trim & vbTab &
                        Me.TextBox004.Text.Trim & vbTab &
                        Me.TextBox005.Text.Trim & vbTab &
                        Me.TextBox006.Text.Trim & vbTab &
                        Me.TextBox007.Text.Trim & vbTab &
                        Me.TextBox008.Text.Trim & vbTab)
        Return strRetorno
    End Function
    ''' <summary>
    ''' Both F9 and F12 call this directly to return to view mode. With a blank selection,
    ''' Visivel(0, True) hides every numbered field and re-enables the combo.
    ''' </summary>
    Private Sub TEFComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TEFComboBox.SelectedIndexChanged
        If Me.TEFComboBox.Text.Trim <> "" Then
            DesenharTela(TEFComboBox.Text.Trim, True)
        Else
            Visivel(0, True)
        End If
    End Sub
    ''' <summary>
    ''' Returns "COD_PROMOCAO-DSC_PROMOCAO" from the first row whose cod_promocao equals sCodigo. If
    ''' nothing matches, it returns False and an empty sValor.
    ''' </summary>
    Private Function RetornaPromocao(ByVal dtDados As DataTable, ByVal sCodigo As String, ByRef sValor As String) As Boolean
        Dim bResult As Boolean = False
        Dim drDados() As DataRow
        Try
            sValor = ""
            drDados = dtDados.Select("cod_promocao = '" & sCodigo & "' ")
            If drDados IsNot Nothing AndAlso drDados.Length > 0 Then
                bResult = True
                sValor = drDados(0)("COD_PROMOCAO").ToString & "-" & drDados(0)("DSC_PROMOCAO").ToString
            End If
        Catch ex As Exception
            Throw New Exception("RetornaPromocao - " & vbNewLine & ex.Message)
        End Try
        Return bResult
    End Function
    Private Sub ShapeContainer1_Load(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Fills the visible boxes with preset paths, file name and a 90 timeout based on the entry
    ''' code. For code "D", the choice depends on a substring of the name piece, matched
    ''' case-insensitively and tested in the order shown. Nothing is saved here, and _sGuardaDados
    ''' is not refreshed, so the next F12 sees a change and writes these values.
    ''' </summary>
    Private Sub ValoresDefault(ByVal sTEF As String)
        Dim sDSTEF As String
        Dim sNomeTef As String = ""
        Dim sNGM As String = ""
        sNomeTef = Auxiliares.Publicas.objSTR.RetString(sTEF, "-", 1).Trim
        sNGM = Auxiliares.Publicas.objSTR.RetString(sTEF, "-", 2).Trim
        '----------------
        CfgTefPublic.RetornaDescricao(CfgTefPublic._dtTEFs, sNomeTef, sDSTEF)

        Select Case sNomeTef
            Case CfgTefPublic.ClienteSitef
                Me.TextBox001.Text = "c:\CLIENT\REQ\"
                Me.TextBox002.Text = "c:\CLIENT\RESP\"
                Me.TextBox003.Text = "intpos.001"
                Me.TextBox004.Text = "90"
            Case CfgTefPublic.ConvCard
                Me.TextBox001.Text = "c:\ger_convenio\tx\"
                Me.TextBox002.Text = "c:\ger_convenio\rx\"
                Me.TextBox003.Text = "crtsol.001"
                Me.TextBox004.Text = "90"
            Case CfgTefPublic.GerenciadorPadrao
                ' The first matching substring wins. A name with none of them falls through to the
                ' final Else preset.
                If sNGM.IndexOf("paygo", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                    Me.TextBox001.Text = "c:\PAYGO\REQ\"
                    Me.TextBox002.Text = "c:\PAYGO\RESP\"
                    Me.TextBox003.Text = "intpos.001"
                    Me.TextBox004.Text = "90"
                ElseIf sNGM.IndexOf("padrao", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                    Me.TextBox001.Text = "c:\TEF_DISC\REQ\"
                    Me.TextBox002.Text = "c:\TEF_DISC\RESP\"
                    Me.TextBox003.Text = "intpos.001"
                    Me.TextBox004.Text = "90"
                ElseIf sNGM.IndexOf("auttar", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                    Me.TextBox001.Text = "c:\AUTTAR_TEFIP\REQ\"
                    Me.TextBox002.Text = "c:\AUTTAR_TEFIP\RESP\"
                    Me.TextBox003.Text = "intpos.001"
                    Me.TextBox004.Text = "90"
                ElseIf sNGM.IndexOf("sorocred", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                    Me.TextBox001.Text = "c:\FWTEF\REQ\"
                    Me.TextBox002.Text = "c:\FWTEF\RSP\"
                    Me.TextBox003.Text = "intpos.001"
                    Me.TextBox004.Text = "90"
                Else
                    Me.TextBox001.Text = "c:\TEF_DIAL\REQ\"
                    Me.TextBox002.Text = "c:\TEF_DIAL\RESP\"
                    Me.TextBox003.Text = "intpos.001"
                    Me.TextBox004.Text = "90"
                End If
            Case Else
                ' As in DesenharTela, only a nonzero enum result reaches the Select. Only VPOSPIX
                ' sets a default, its service address.
                If Auxiliares.clsEnum.ToEnumFromDescription(Of Publicas.enumTEF)(sNomeTef) Then
                    Select Case Auxiliares.clsEnum.ToEnumFromDescription(Of Publicas.enumTEF)(sNomeTef)
                        Case Publicas.enumTEF.VPOSPIX
                            Me.TextBox001.Text = "https://incubadora-mp-api-hml.matera.systems"
                    End Select
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Decides visibility from the number at the end of each control's name. Numbered labels and
    ''' text boxes up to iNivel are shown, and they are enabled only when bExibir is False. For
    ''' example, Visivel(1, True) shows Label001/TextBox001 read-only and hides 002–008. Unnumbered
    ''' labels and boxes appear only when iNivel is above 1.
    ''' </summary>
    Private Sub Visivel(ByVal iNivel As Integer, ByVal bExibir As Boolean)
        Dim sNome As String = ""
        Dim iNome As Integer = -1
        For Each ofrm As Control In Me.Controls
            sNome = ofrm.GetType.ToString
            If ofrm.GetType Is GetType(Label) Then
                ' Excludes the TEF caption label and the border "line" labels so they are never
                ' hidden.
                If CType(ofrm, Label).Name.ToLower <> "labeltef" AndAlso CType(ofrm, Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) = -1 Then
                    sNome = CType(ofrm, Label).Name.ToLower.Replace("label", "")
                    ' If the name has no numeric suffix, TryParse leaves iNome at 0. The control
                    ' then follows the unnumbered rule below instead of keeping the previous
                    ' control's number.
                    Integer.TryParse(sNome, iNome)
                    If iNome > 0 Then
                        CType(ofrm, Label).Visible = ((iNivel >= 1) AndAlso (iNome <= iNivel))
                        CType(ofrm, Label).Enabled = Not bExibir
                    Else
                        CType(ofrm, Label).Visible = (iNivel > 1)
                    End If
                End If
            ElseIf ofrm.GetType Is GetType(LinkLabel) Then
                ' Numbered link labels are always hidden and disabled. llblValorPadrao has no
                ' number and is handled after the loop.
                sNome = CType(ofrm, LinkLabel).Name.ToLower.Replace("llbl", "")
                Integer.TryParse(sNome, iNome)
                If iNome > 0 Then
                    CType(ofrm, LinkLabel).Visible = False
                    CType(ofrm, LinkLabel).Enabled = False
                End If
            ElseIf sNome.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                sNome = CType(ofrm, TextBox).Name.ToLower.Replace("textbox", "")
                Integer.TryParse(sNome, iNome)
                If iNome > 0 Then
                    CType(ofrm, TextBox).Visible = ((iNivel >= 1) AndAlso (iNome <= iNivel))
                    CType(ofrm, TextBox).Enabled = Not bExibir
                Else
                    CType(ofrm, TextBox).Visible = (iNivel > 1)
                End If
            ElseIf sNome.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If CType(ofrm, ComboBox).Name.ToLower <> "tefcombobox" Then
                    sNome = CType(ofrm, ComboBox).Name.ToLower.Replace("combobox", "")
                    Integer.TryParse(sNome, iNome)
                    If iNome > 0 Then
                        CType(ofrm, ComboBox).Visible = False
                        CType(ofrm, ComboBox).Enabled = False
                    Else
                        CType(ofrm, ComboBox).Visible = (iNivel > 1)
                    End If
                Else
                    ' In view mode (bExibir True) the combo is always enabled. In edit mode it is
                    ' disabled unless iNivel is 0 or less. The disabled combo is how F9 and F12
                    ' recognize an open edit.
                    If Not bExibir Then
                        CType(ofrm, ComboBox).Enabled = (iNivel <= 0)
                    Else
                        CType(ofrm, ComboBox).Enabled = True
                    End If
                End If
            End If
        Next
        ' The default-values link mirrors Label001, so it appears and is usable only while an
        ' entry's fields are shown and editable.
        Me.llblValorPadrao.Visible = Me.Label001.Visible
        Me.llblValorPadrao.Enabled = Me.Label001.Enabled
    End Sub
    Private Sub FormConfigTEF_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.F9
                ' Routed through the button handlers, so their Enabled guards also block repeated
                ' key presses while an action is running.
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
            Case Else

        End Select
    End Sub
    Private Sub TEFComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TEFComboBox.KeyDown
        Select Case e.KeyValue
            Case Keys.Enter
                ' Enter on the combo acts as F12. In selection mode it opens the chosen entry for
                ' editing.
                F12Button_Click(sender, Nothing)
            Case Else

        End Select
    End Sub
    ''' <summary>
    ''' In selection mode, sets _bClose so FormClosing lets the form close. In edit mode, asks for
    ''' confirmation only if the fields differ from the snapshot. On Yes, it redraws the entry
    ''' read-only, which discards the edits.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Both buttons are disabled during the action, so a second click or F9 press made
            ' meanwhile does nothing.
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                If TEFComboBox.Enabled Then
                    Me._bClose = True
                    Me.Close()
                Else
                    Dim resultado As DialogResult = DialogResult.Yes
                    ' With no changes, resultado stays Yes, so leaving edit mode needs no prompt.
                    If _sGuardaDados <> MontaDadosString() Then
                        resultado = MessageBox.Show(Me,
                                                    "Os Dados Alterados Serão Ignorados !" & vbCr &
                                                    "Confirma ?", "Atenção",
                                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                                    MessageBoxDefaultButton.Button2)
                    End If
                    Me.F9Button.Enabled = True
                    Me.F12Button.Enabled = True
                    If resultado = DialogResult.Yes Then
                        TEFComboBox_SelectedIndexChanged(sender, Nothing)
                        Me.TEFComboBox.Focus()
                        TEFComboBox.Select()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' In selection mode, opens the chosen entry for editing. In edit mode, saves only when the
    ''' fields differ from the snapshot, then returns to view mode. With a blank selection it does
    ''' nothing. The Finally block re-enables both buttons even if saving throws.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If Me.F12Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False

                If TEFComboBox.Text.Trim <> "" Then
                    If TEFComboBox.Enabled = False Then
                        If _sGuardaDados <> MontaDadosString() Then
                            GravarDados(TEFComboBox.Text.Trim)
                        End If
                        ' Runs after GravarDados has reloaded _dtDados, so the view-mode redraw
                        ' shows what was just written.
                        TEFComboBox_SelectedIndexChanged(sender, Nothing)
                        Me.TEFComboBox.Focus()
                        TEFComboBox.Select()
                    Else
                        DesenharTela(TEFComboBox.Text.Trim, False)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Only reachable while the link is visible and enabled, which Visivel ties to Label001 in edit
    ''' mode.
    ''' </summary>
    Private Sub llblValorPadrao_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblValorPadrao.LinkClicked
        ValoresDefault(TEFComboBox.Text.Trim)
    End Sub
End Class
