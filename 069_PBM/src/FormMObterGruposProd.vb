' Lets the user link each product line to a product group in a grid, then saves those links as
' configuration entries under one fixed section. On load, CfgPublic's shared state is reset, the
' lines are read, and the section's existing entries are read only if the line read returns True.
' DesenharTela then fills the grid and records a tab-joined snapshot from MontaDadosString. F12
' compares the grid with that snapshot and, if they differ, deletes the whole section and rewrites
' the links. F9 closes the form, asking for confirmation first if the grid differs from the
' snapshot.
Option Explicit On

Public Class FormMObterGruposProd

#Region "Declaração de constantes e variáveis"

    Private _oCAD As CadastrarDadosTEF
    Private _bClose As Boolean = False
    Private _dtDados As DataTable
    ''' <summary>
    ''' Snapshot of the grid as built by MontaDadosString, taken after drawing and after each save;
    ''' F9 and F12 compare against it to detect edits.
    ''' </summary>
    Private _sGuardaDados As String = ""
    ''' <summary>
    ''' Group list for the grid's combo column, set by the caller before the form loads; when
    ''' Nothing or empty, the combo has no data source.
    ''' </summary>
    Public _oGrupos() As M_OBTER_GRUPOS_PROD_RET.GRUPO
    ''' <summary>
    ''' "M" selects the DB2 connection on load; any other value selects CRM, which makes the grid
    ''' read-only and disables F12.
    ''' </summary>
    Public _sQuemChama As String = "M"
    Private Shared _sDscSecao As String = "WSConvenio-Relacionar_Linhas"
    ''' <summary>
    ''' Shared, so the nested CadastrarDadosTEF reads the same value when it checks the connection;
    ''' it is reassigned on every Load.
    ''' </summary>
    Private Shared _tpConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.ConexaoDB2

#End Region

    Public Sub New()

        InitializeComponent()
        Dim sTipo As String = ""
        ' KeyPreview lets the form's KeyDown see F9/F12 even while the grid has focus.
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Relacionar Linhas"
        ' The designer size becomes the minimum, so resizing can only grow the layout set by the
        ' anchors below.
        Me.MinimumSize = New Size(Width, Height)

        ' Anchors only direct children of the form; the type test is a substring match on the full
        ' type name, e.g. "System.Windows.Forms.TextBox" contains "textbox".
        For Each oControle As Control In Me.Controls()
            sTipo = oControle.GetType.ToString
            If oControle.GetType Is GetType(Label) Then
                If DirectCast(oControle, Label).Text.ToLower = "pbm" Then
                    DirectCast(oControle, Label).Anchor = AnchorStyles.Left Or AnchorStyles.Top
                Else
                    DirectCast(oControle, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf sTipo.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oControle, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ElseIf sTipo.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oControle, Button).Anchor = AnchorStyles.Left Or AnchorStyles.Top
            ElseIf sTipo.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If DirectCast(oControle, ComboBox).Name.ToLower <> "pbmcombobox" Then
                    DirectCast(oControle, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    DirectCast(oControle, ComboBox).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End If
        Next

        ' These explicit anchors run after the loop, so they override whatever the loop gave these
        ' controls; F9 and F12 end up bottom-anchored rather than left/top.
        dgvGrupos.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Left Or AnchorStyles.Bottom
        lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        lblLeftLine.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
        lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
    End Sub

#Region "Formulário"

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try

            ' F9 can also arrive from KeyDown while the button is disabled, so this guard stops a
            ' second run while one is in progress.
            If Not F9Button.Enabled Then Exit Sub

            F9Button.Enabled = False
            F12Button.Enabled = False

            Dim RetornoMSG As DialogResult = DialogResult.Yes

            ' No prompt when nothing changed: the snapshot equals the current grid text, so
            ' RetornoMSG stays Yes and the form closes directly.
            If _sGuardaDados <> MontaDadosString() Then
                'o usuário modificou os dados da grade e optou por sair sem gravar
                RetornoMSG = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & vbCr & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            End If

            ' This is the only path that sets _bClose, so F9 is the only way the user can close this form.
            If RetornoMSG = DialogResult.Yes Then
                _bClose = True
                Me.Close()

            Else
                F9Button.Enabled = True
                ' F12 is re-enabled only under DB2, matching the state set on Load.
                F12Button.Enabled = (_tpConexao = Auxiliares.Auxiliar.TipoConexao.ConexaoDB2)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = (_tpConexao = Auxiliares.Auxiliar.TipoConexao.ConexaoDB2)
        End Try

    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            ' Same re-entry guard as F9, since KeyDown calls this handler directly.
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                ' Commits a combo edit still in progress, so its value is included in the
                ' comparison and the save.
                dgvGrupos.EndEdit()

                If _sGuardaDados <> MontaDadosString() Then
                    GravarDados()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs after both success and error, restoring the buttons to their Load state.
            F9Button.Enabled = True
            F12Button.Enabled = (_tpConexao = Auxiliares.Auxiliar.TipoConexao.ConexaoDB2)
        End Try

    End Sub

#End Region

#Region "Metodos"

    Private Sub CarregaDados()

        Try
            ' Configuration is read only when the line read succeeds and returns at least one row;
            ' otherwise CfgPublic._dtDados stays Nothing.
            If _oCAD.ListarLinhas(CfgPublic._dtLinhas, Me) Then
                _oCAD.ListarConfiguracao(CfgPublic._dtDados, _sDscSecao)
            End If
        Catch ex As Exception
            ' Any failure is rethrown with a prefix; Load has no handler, so it propagates out of
            ' the form's load.
            Throw New Exception("Erro CarregaCombo" & vbCrLf & ex.Message)
        Finally
        End Try
    End Sub

    Private Sub DesenharTela(ByVal dtDados As DataTable)
        Dim cboProduto As New DataGridViewComboBoxColumn
        Dim nAtu As Integer
        Dim sLinhaProd As String
        Dim i As Integer

        dgvGrupos.Columns.Clear()
        dgvGrupos.Rows.Clear()
        dgvGrupos.RowHeadersVisible = False
        dgvGrupos.AllowUserToAddRows = False

        cboProduto.HeaderText = "Grupos"
        cboProduto.Name = "cmbGrupoProduto"

        If _oGrupos IsNot Nothing Then
            If _oGrupos.Count > 0 Then
                cboProduto.ValueMember = "GRUPO_PROD_ID"
                cboProduto.DisplayMember = "DESCRICAO"
                cboProduto.DataSource = _oGrupos
            End If
        End If


        dgvGrupos.Columns.Add("COD_LINHA_PRODUTO", "Cod. Linha")
        dgvGrupos.Columns.Add("DSC_LINHA_PRODUTO", "Nome Linha")
        dgvGrupos.Columns.Add(cboProduto)

        With dgvGrupos.Columns("COD_LINHA_PRODUTO")
            .ReadOnly = True
            .Width = 50
        End With

        With dgvGrupos.Columns("DSC_LINHA_PRODUTO")
            .ReadOnly = True
            .Width = 125
        End With


        With dgvGrupos.Columns("cmbGrupoProduto")
            ' Under CRM the group column cannot be edited, so the form only displays the current
            ' links.
            .ReadOnly = _tpConexao = Auxiliares.Auxiliar.TipoConexao.ConexaoCRM
            .Width = 150
        End With


        dgvGrupos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvGrupos.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        If CfgPublic._dtLinhas IsNot Nothing Then
            If CfgPublic._dtLinhas.Rows.Count > 0 Then

                sLinhaProd = ""

                'se estiver menos linhas que a tela atualiza a tela
                nAtu = dgvGrupos.Rows.Count

                ' Adds one grid row per line with a non-blank code; e.g. 3 lines with one blank
                ' code give 2 rows.
                For i = 0 To (CfgPublic._dtLinhas.Rows.Count - 1) - nAtu
                    sLinhaProd = CfgPublic._dtLinhas.Rows(i).Item("COD_LINHA_PRODUTO").ToString.Trim
                    If sLinhaProd <> "" Then
                        dgvGrupos.Rows.Add()
                    End If
                Next

                ' The grid index i advances only for non-blank codes, so grid rows stay contiguous
                ' while blank-coded lines are skipped.
                i = 0
                For Each oRow As DataRow In CfgPublic._dtLinhas.Rows
                    sLinhaProd = oRow.Item("COD_LINHA_PRODUTO").ToString.Trim
                    If sLinhaProd <> "" Then
                        dgvGrupos.Rows(i).Cells("COD_LINHA_PRODUTO").Value = sLinhaProd
                        dgvGrupos.Rows(i).Cells("DSC_LINHA_PRODUTO").Value = oRow.Item("DSC_LINHA_PRODUTO").ToString.Trim
                        ' Cell Value is passed ByRef, so it receives the stored DSC_VALOR for this
                        ' line code (type "1", empty terminal), or "" when no entry exists.
                        CfgPublic.RetornaInf(CfgPublic._dtDados, _sDscSecao, sLinhaProd, dgvGrupos.Rows(i).Cells("cmbGrupoProduto").Value, 1, "")
                        i = i + 1
                    End If
                Next

            End If
        End If

        ' Taken after the grid is filled, so a freshly drawn grid always compares as unchanged.
        _sGuardaDados = MontaDadosString()

    End Sub

    Private Sub dgvGrupos_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvGrupos.EditingControlShowing

        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            ' Lets the user type in the group combo and get suggestions drawn from its list items.
            DirectCast(e.Control, ComboBox).DropDownStyle = ComboBoxStyle.DropDown
            DirectCast(e.Control, ComboBox).AutoCompleteSource = AutoCompleteSource.ListItems
            DirectCast(e.Control, ComboBox).AutoCompleteMode = AutoCompleteMode.Suggest
        End If

    End Sub

    Private Sub FormMObterGruposProd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A user-initiated close is cancelled unless F9 has set _bClose; closes for other reasons,
        ' such as shutdown, are not blocked.
        If Not _bClose AndAlso e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
    End Sub

    Private Sub FormMObterGruposProd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _oCAD = New CadastrarDadosTEF
        _bClose = False

        ' Clears the shared CfgPublic state first, so nothing from an earlier open of the form
        ' carries over.
        CfgPublic.Iniciar()

        ' IIf returns Object; the result is converted back to TipoConexao on assignment.
        _tpConexao = IIf(_sQuemChama <> "M", Auxiliares.Auxiliar.TipoConexao.ConexaoCRM, Auxiliares.Auxiliar.TipoConexao.ConexaoDB2)

        F12Button.Enabled = (_tpConexao = Auxiliares.Auxiliar.TipoConexao.ConexaoDB2)


        CarregaDados()
        DesenharTela(CfgPublic._dtDados)

    End Sub

    Private Sub GravarDados()
        Dim sId As String
        Dim oRow As DataGridViewRow
        Dim S As String

        'apaga secao
        CfgPublic.DeletarInfDados(_sDscSecao)

        For Each oRow In dgvGrupos.Rows
            sId = oRow.Cells("COD_LINHA_PRODUTO").Value.ToString.Trim

            S = Auxiliares.Publicas.objAUX.GetValueNothing(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim
            ' Only lines with a group selected are written, one entry per line keyed by the line
            ' code, using the current connection type.
            If S <> "" Then
                Almevik.ProPublicas.Configuracao(Me, _sDscSecao, sId, S, Almevik.ProPublicas.ConfiguracaoEnum.Grava, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, "W")
            End If
        Next

        ' Refreshes the snapshot so a later F9 does not warn about changes that have just been
        ' saved.
        _sGuardaDados = MontaDadosString()
    End Sub

    Private Function MontaDadosString() As String
        Dim Resposta As String = ""
        Dim oRow As DataGridViewRow

        For Each oRow In dgvGrupos.Rows
            ' Each row adds code, name and group, each followed by a tab; e.g. row 10 /
            ' "Vitaminas" / 5 gives "10\tVitaminas\t5\t". An unset group counts as "".
            Resposta = Resposta & oRow.Cells("COD_LINHA_PRODUTO").Value.ToString.Trim & vbTab _
                                & oRow.Cells("DSC_LINHA_PRODUTO").Value.ToString.Trim & vbTab _
                                & Auxiliares.Publicas.objAUX.GetValueNothing(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim & vbTab
        Next

        Return Resposta

    End Function

    Private Sub FormMObterGruposProd_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Maps the F9 and F12 keys to the same handlers as the buttons, relying on their Enabled
        ' guards.
        Select Case e.KeyValue
            Case Keys.F9
                F9Button_Click(sender, New EventArgs)
            Case Keys.F12
                F12Button_Click(sender, New EventArgs)
        End Select

    End Sub


#End Region

#Region "Classes"

    ''' <summary>
    ''' Loads the two tables the form needs, using the shared command, connection and reader held in
    ''' CfgPublic.
    ''' </summary>
    Public Class CadastrarDadosTEF


        Public Sub New()

        End Sub
        Public Function ListarLinhas(ByRef dtDados As DataTable, ByVal wMe As System.Windows.Forms.IWin32Window) As Boolean
            Dim bResp As Boolean
            Dim sErro As String = New String(String.Empty)

            bResp = False
            ' dtDados is cleared on entry, so after a failure the caller sees Nothing or an empty
            ' table, never stale data.
            dtDados = Nothing

            Try

                ' Reads the lines only when VerDadosInicial returns True for the current
                ' connection type; otherwise the result stays False.
                If Almevik.ProPublicas.VerDadosInicial(wMe, CfgPublic._strServer, CfgPublic._oConexao, False, False, sErro, False, True, False, FormMObterGruposProd._tpConexao, False) Then

                    CfgPublic._oComando = New Conexao.GenericCommand
                    CfgPublic._oComando.Connection = CfgPublic._oConexao
                    CfgPublic._oComando.CommandText = Almevik.StringConexao.StringLinhaProduto("")

                    ' True only if the read succeeds and returns at least one line; the form
                    ' depends on this to decide whether to load configuration.
                    bResp = (CfgPublic._oAdo.GenericReadSql(dtDados, CfgPublic._oComando, "TB_LINHA_PRODUTO", Nothing, True) AndAlso (dtDados.Rows.Count > 0))

                End If

            Catch ex As Exception
                Throw
            End Try

            Return bResp

        End Function

        Public Function ListarConfiguracao(ByRef dtDados As DataTable, ByVal sSecao As String) As Boolean
            Dim bResp As Boolean = False

            ' Rebuilt as a new table on every call; the result is True only when the read succeeds
            ' and the section has at least one entry, but CarregaDados ignores it.
            dtDados = Nothing


            Try
                CfgPublic._oComando = New Conexao.GenericCommand
                CfgPublic._oComando.Connection = CfgPublic._oConexao

                dtDados = New DataTable
                CfgPublic._oComando.CommandText = ClassComando.SelectConfiguracao(Almevik.ProPublicas.sCodLoja, sSecao)
                bResp = (CfgPublic._oAdo.GenericReadSql(dtDados, CfgPublic._oComando, "TB_CONFIGURACAO", Nothing, True) AndAlso dtDados.Rows.Count > 0)


            Catch ex As Exception
                Throw
            End Try

            Return bResp

        End Function

    End Class

    ''' <summary>
    ''' Shared state used by both the form and CadastrarDadosTEF; all form instances share these
    ''' members.
    ''' </summary>
    Public Class CfgPublic

        Public Shared _oAdo As New Conexao.ADOSeven.GenericSql
        Public Shared _oComando As Conexao.GenericCommand
        Public Shared _oConexao As New Object
        Public Shared _oData As New Auxiliares.Data
        Public Shared _strServer As New Conexao.Util.Server
        Public Shared _dtDados As DataTable = Nothing
        Public Shared _dtLinhas As DataTable = Nothing
        Public Shared _sTerminal As String = ""

        ''' <summary>
        ''' Resets the reader, command, connection, server and both tables; _oData and _sTerminal
        ''' are not reset.
        ''' </summary>
        Public Shared Sub Iniciar()

            _oAdo = New Conexao.ADOSeven.GenericSql
            _oComando = Nothing
            _oConexao = New Object
            _strServer = New Conexao.Util.Server
            _dtDados = Nothing
            _dtLinhas = Nothing

        End Sub

        ''' <summary>
        ''' Sets sValor to "" first, so a missing match leaves "" rather than the caller's old
        ''' value; when several rows match, the first row's DSC_VALOR is used.
        ''' </summary>
        Public Shared Function RetornaInf(dtDados As DataTable, ByVal sSecao As String, ByVal sChave As String, ByRef sValor As String, ByVal sTipo As String, ByVal sTerminal As String) As Boolean
            Dim bResp As Boolean = False

            Try
                sValor = ""
                Dim oResult As DataRow() = dtDados.Select("dsc_secao = '" & sSecao & "' and dsc_chave = '" & sChave & "' and flg_tipo = '" & sTipo & "' and cod_terminal = '" & sTerminal & "'")
                If Not (oResult Is Nothing) AndAlso (oResult.Length > 0) Then
                    bResp = True
                    sValor = oResult(0)("DSC_VALOR").ToString()
                End If
            Catch ex As Exception
                Throw New Exception("RetornaInf - " & vbCrLf & ex.Message)
            End Try

            Return bResp
        End Function

        ''' <summary>
        ''' Deletes every entry of the section for the current store, using the shared command,
        ''' connection and reader; errors are rethrown with a prefix.
        ''' </summary>
        Public Shared Function DeletarInfDados(sSecao) As Boolean
            Dim bResp As Boolean = False

            Try
                _oComando = New Conexao.GenericCommand
                _oComando.Connection = _oConexao
                _oComando.CommandText = ClassComando.DeletaSecaoConfiguracao(Almevik.ProPublicas.sCodLoja, sSecao)
                bResp = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

            Catch ex As Exception
                Throw New Exception("DeletarInfDados - " & vbCrLf & ex.Message)
            End Try

            Return bResp
        End Function

    End Class

#End Region

End Class
