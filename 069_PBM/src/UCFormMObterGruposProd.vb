' Shows a form that links each product line read from the database to one product group, and
' stores the chosen group for each line as configuration entries under one section. On load it
' resets the shared state in CfgPublic, picks database or file mode from _sQuemChama, reads the
' lines and then the section's saved entries through CadastrarDadosTEF, and fills the grid,
' restoring each saved group. A tab-separated snapshot of the grid is taken after filling and
' after each save. Comparing it with the current grid decides whether F12 has anything to write
' and whether F9 must ask before discarding edits. Saving deletes the whole section and rewrites
' one entry per line that has a group, and the form can only be closed through F9.
Imports Conexao
Imports Conexao.ADOSeven
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports PBM.wsUltraCardV2
Imports System.Data.SqlTypes

Public Class UCFormMObterGruposProd
    ''' <summary>
    ''' Created on each load; it reads the lines and the saved configuration.
    ''' </summary>
    Private _oCAD As CadastrarDadosTEF
    ''' <summary>
    ''' Gate for FormClosing: only F9 sets it to True, so every other close attempt is cancelled.
    ''' </summary>
    Private _bClose As Boolean = False
    Private _dtDados As DataTable
    Private _sDscSecao As String
    ''' <summary>
    ''' Snapshot built by MontaDadosString after the grid is filled and after each save; F9 and F12
    ''' compare against it to detect unsaved edits.
    ''' </summary>
    Private _sGuardaDados As String = ""
    ''' <summary>
    ''' Group list the caller supplies before the form loads; it is the combo column's data source
    ''' and the set of ids RetornaInf accepts when restoring saved values.
    ''' </summary>
    Public _oGruposProduto As GrupoProduto()
    ''' <summary>
    ''' Read in Load: "M" gives database mode, and any other value gives file mode, where the group
    ''' column is read-only and F12 stays disabled. It must be set before the form is shown.
    ''' </summary>
    Public _sQuemChama As String = "M"
    ''' <summary>
    ''' Shared, so every instance sees it, and CadastrarDadosTEF.ListarLinhas passes it on; Load
    ''' overwrites it each time.
    ''' </summary>
    Private Shared _tpConexao As Auxiliar.TipoConexao = Auxiliar.TipoConexao.Banco


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim sName As String = ""

        '--------------------------------------------
        ' FAZ O FORMULARIO 
        '--------------------------------------------
        KeyPreview = True
        MinimizeBox = False
        ShowIcon = False
        StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Relacionar Linhas"
        ' Fixes the designed size as the smallest size, so the form cannot be shrunk below its
        ' layout.
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)

        ''--------------------------------------------
        '' Renderizar Objetos do formulario
        ''--------------------------------------------
        For Each oControl As Control In Me.Controls

            ' Busca o Name do controle
            sName = oControl.GetType.ToString
            ' Labels are matched by exact type; other controls are matched by their full type name
            ' containing "textbox", "button" or "combobox" and then cast to that class. Text boxes
            ' and combo boxes stretch with the width; the one named pbmcombobox also stays pinned
            ' to the top.
            If oControl.GetType Is GetType(Label) Then
                If CType(oControl, Label).Text.ToLower = "pbm" Then
                    CType(oControl, Label).Anchor = AnchorStyles.Left Or AnchorStyles.Top
                Else
                    CType(oControl, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf sName.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(oControl, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ElseIf sName.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                CType(oControl, Button).Anchor = AnchorStyles.Left Or AnchorStyles.Top
            ElseIf sName.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If CType(oControl, ComboBox).Name.ToLower <> "pbmcombobox" Then
                    CType(oControl, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    CType(oControl, ComboBox).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End If
        Next
        ' The grid stretches in both directions and takes all the growth on resize, while the line
        ' labels that form the frame follow the edges they border.
        dgvGrupos.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        lblTopLine.Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right)
        lblLeftLine.Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom)
        lblRightLine.Anchor = (AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right)
        lblMiddleLine.Anchor = (AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom)
        lblBottomLine.Anchor = (AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom)

        ' With only Bottom set, both buttons follow the bottom edge without being stretched.
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
    End Sub

    ''' <summary>
    ''' Closes the form, asking first when the grid differs from the last snapshot; the question
    ''' defaults to No. Both buttons are disabled while it runs, so a repeated click or key press
    ''' fails the Enabled check and is ignored.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                Dim iResult As DialogResult = DialogResult.Yes
                If _sGuardaDados <> MontaDadosString() Then
                    iResult = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & vbCr &
                                               "Confirma ?", "Atenção",
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                End If
                If iResult = DialogResult.Yes Then
                    ' Must be set before Close, otherwise FormClosing cancels the close.
                    _bClose = True
                    Close()
                Else
                    F9Button.Enabled = True
                    ' F12 is re-enabled only in database mode, matching Load.
                    F12Button.Enabled = _tpConexao = Auxiliar.TipoConexao.Banco
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = _tpConexao = Auxiliar.TipoConexao.Banco
        End Try
    End Sub

    ''' <summary>
    ''' Saves only when the grid differs from the snapshot, so with no edits nothing is deleted or
    ''' written. The Finally block re-enables the buttons whether the save succeeded or threw.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False

                If _sGuardaDados <> MontaDadosString() Then
                    GravarDados()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            F9Button.Enabled = True
            F12Button.Enabled = _tpConexao = Auxiliar.TipoConexao.Banco
        End Try
    End Sub

    ''' <summary>
    ''' ListarConfiguracao reuses the shared connection passed to VerDadosInicial in ListarLinhas.
    ''' It therefore runs only when the lines were read and at least one exists; otherwise _dtDados
    ''' stays Nothing. Errors are rethrown with a prefix.
    ''' </summary>
    Private Sub CarregaDados()
        Try
            If _oCAD.ListarLinhas(CfgPublic._dtLinhas, Me) Then
                _oCAD.ListarConfiguracao(CfgPublic._dtDados, _sDscSecao)
            End If
        Catch ex As Exception
            Throw New Exception("Erro CarregaCombo" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: two read-only columns for code and name and a combo column
    ''' of groups, then one row per line with a non-blank code.
    ''' </summary>
    Private Sub DesenharTela(dtDados As DataTable)
        Dim oColGrupos As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn()
        dgvGrupos.Columns.Clear()
        dgvGrupos.Rows.Clear()
        dgvGrupos.RowHeadersVisible = False
        dgvGrupos.AllowUserToAddRows = False

        oColGrupos.HeaderText = "Grupos"
        oColGrupos.Name = "cmbGrupoProduto"
        ' Without groups the combo column has no data source, so no group can be picked or
        ' restored.
        If _oGruposProduto IsNot Nothing AndAlso _oGruposProduto.Count > 0 Then
            oColGrupos.ValueMember = "id"
            oColGrupos.DisplayMember = "descricao"
            oColGrupos.DataSource = _oGruposProduto
        End If

        dgvGrupos.Columns.Add("COD_LINHA_PRODUTO", "Cod. Linha")
        dgvGrupos.Columns.Add("DSC_LINHA_PRODUTO", "Nome Linha")
        dgvGrupos.Columns.Add(oColGrupos)

        With dgvGrupos.Columns("COD_LINHA_PRODUTO")
            .ReadOnly = True
            .Width = 50
        End With
        With dgvGrupos.Columns("DSC_LINHA_PRODUTO")
            .ReadOnly = True
            .Width = 125
        End With
        With dgvGrupos.Columns("cmbGrupoProduto")
            ' In file mode the group cannot be edited.
            .ReadOnly = _tpConexao = Auxiliar.TipoConexao.Arquivo
            .Width = 150
        End With

        ''Define que toda linha ou coluna ajusta-se de auto acordo com seu conteúdo ao redimensionar um control.
        dgvGrupos.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        ' Only grow height for the DataGridView
        dgvGrupos.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        ' Carrega os dados
        If CfgPublic._dtLinhas IsNot Nothing AndAlso CfgPublic._dtLinhas.Rows.Count > 0 Then
            Dim iLinha As Integer
            Dim sCodLinhaProduto As String = ""
            Dim iCont As Integer = dgvGrupos.Rows.Count
            ' Rows were cleared above and user-added rows are off, so iCont is 0 and one row is
            ' added for each line with a non-blank code. Example: three lines where the second has
            ' a blank code give two rows.
            For i As Integer = 0 To CfgPublic._dtLinhas.Rows.Count - 1 - iCont
                sCodLinhaProduto = CfgPublic._dtLinhas.Rows(i)("COD_LINHA_PRODUTO").ToString.Trim
                If sCodLinhaProduto <> "" Then
                    dgvGrupos.Rows.Add()
                End If
            Next
            ' iLinha advances only on non-blank codes, so rows line up with the lines counted by
            ' the loop above; in the example, the third line fills row 1.
            iLinha = 0
            For Each RowLinha As DataRow In CfgPublic._dtLinhas.Rows
                sCodLinhaProduto = RowLinha("COD_LINHA_PRODUTO").ToString.Trim
                If sCodLinhaProduto <> "" Then
                    dgvGrupos.Rows(iLinha).Cells("COD_LINHA_PRODUTO").Value = sCodLinhaProduto
                    dgvGrupos.Rows(iLinha).Cells("DSC_LINHA_PRODUTO").Value = RowLinha("DSC_LINHA_PRODUTO").ToString.Trim
                    ' The cell's Value is passed ByRef, so VB writes the restored id, or Nothing,
                    ' back into the cell after the call. Lookups use the line code as key, type
                    ' "1" and an empty terminal.
                    CfgPublic.RetornaInf(CfgPublic._dtDados, _sDscSecao, sCodLinhaProduto, _oGruposProduto, dgvGrupos.Rows(iLinha).Cells("cmbGrupoProduto").Value, 1, "")
                    iLinha += 1
                End If
            Next
        End If

        ' Taken after filling, so loading alone never counts as an edit.
        _sGuardaDados = MontaDadosString()
    End Sub

    ''' <summary>
    ''' Turns the group editor into a combo the user can type in, with suggestions from its list
    ''' items.
    ''' </summary>
    Private Sub dgvGrupos_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgvGrupos.EditingControlShowing
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            CType(e.Control, ComboBox).DropDownStyle = ComboBoxStyle.DropDown
            CType(e.Control, ComboBox).AutoCompleteSource = AutoCompleteSource.ListItems
            CType(e.Control, ComboBox).AutoCompleteMode = AutoCompleteMode.Suggest
        End If
    End Sub

    ''' <summary>
    ''' Cancels every close, including the title-bar button, unless F9 confirmed it.
    ''' </summary>
    Private Sub UCFormMObterGruposProd_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not _bClose Then e.Cancel = True
    End Sub

    Private Sub UCFormMObterGruposProd_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Section name shared by load, delete and save; for example, if _sSecaoCfg were "ABC" the
        ' section would be "ABC-Relacionar_Linhas".
        _sDscSecao = clsUltraCard._sSecaoCfg & "-Relacionar_Linhas"
        _oCAD = New CadastrarDadosTEF
        _bClose = False

        ' Clears the shared tables and connection left by a previous use before reading again.
        CfgPublic.Iniciar()
        _tpConexao = IIf(_sQuemChama <> "M", Auxiliar.TipoConexao.Arquivo, Auxiliar.TipoConexao.Banco)
        F12Button.Enabled = _tpConexao = Auxiliar.TipoConexao.Banco

        ' Order matters: CarregaDados fills the shared tables that DesenharTela reads.
        Call CarregaDados()
        Call DesenharTela(CfgPublic._dtDados)
    End Sub

    ''' <summary>
    ''' Deletes the whole section first, then writes one entry per row that has a group, so a line
    ''' whose group was cleared loses its entry. The snapshot is then refreshed so F9 no longer
    ''' warns.
    ''' </summary>
    Private Sub GravarDados()
        CfgPublic.DeletarInfDados(_sDscSecao)
        Dim sCodLinhaProduto As String
        For Each oRow As DataGridViewRow In Me.dgvGrupos.Rows
            sCodLinhaProduto = oRow.Cells("COD_LINHA_PRODUTO").Value.ToString.Trim
            If objAUX.GetValueNothing(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim <> "" Then
                ' The key is the line code and the value is the selected group id, stored as text
                ' for the current store with an empty terminal, in the current connection mode.
                Almevik.ProPublicas.Configuracao(Me, _sDscSecao, sCodLinhaProduto, objAUX.GetValueNothing(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim, Almevik.ProPublicas.ConfiguracaoEnum.Texto, String.Empty, Almevik.ProPublicas.sCodLoja, _tpConexao, "W")
            End If
        Next

        _sGuardaDados = MontaDadosString()
    End Sub

    ''' <summary>
    ''' Joins the code, name and selected group of each row with tabs into one string, used only to
    ''' compare grid states. An empty grid gives an empty string.
    ''' </summary>
    Private Function MontaDadosString() As String
        MontaDadosString = ""
        For Each oRow As DataGridViewRow In Me.dgvGrupos.Rows
            MontaDadosString += oRow.Cells("COD_LINHA_PRODUTO").Value.ToString.Trim & Chr(9) &
                                oRow.Cells("DSC_LINHA_PRODUTO").Value.ToString.Trim & Chr(9) &
                                objAUX.GetValueNothing(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim & Chr(9)
        Next
    End Function

    ''' <summary>
    ''' KeyPreview, set in the constructor, lets the form see F9 and F12 even while the grid has
    ''' focus. The click handlers check Enabled themselves, so F12 does nothing in file mode.
    ''' </summary>
    Private Sub UCFormMObterGruposProd_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.F9 : F9Button_Click(sender, New System.EventArgs)
            Case Keys.F12 : F12Button_Click(sender, New System.EventArgs)
        End Select
    End Sub

    ''' <summary>
    ''' Reading helper: ListarLinhas must succeed before ListarConfiguracao, since both use the
    ''' shared command and connection in CfgPublic.
    ''' </summary>
    Public Class CadastrarDadosTEF
        ''' <summary>
        ''' Returns True only when the read succeeded and returned at least one row. dtDados is
        ''' reset to Nothing first, so it stays Nothing if the initial check fails.
        ''' </summary>
        Public Function ListarLinhas(ByRef dtDados As DataTable, wMe As IWin32Window) As Boolean
            Dim sCodLoja As New String(String.Empty)
            ListarLinhas = False
            dtDados = Nothing
            Try
                ' Passes the outer class's shared _tpConexao along with the shared server and
                ' connection objects.
                If VerDadosInicial(wMe,
                                   CfgPublic._strServer,
                                   CfgPublic._oConexao,
                                   False,
                                   False,
                                   sCodLoja,
                                   False,
                                   True,
                                   False,
                                   _tpConexao,
                                   False) Then

                    CfgPublic._oComando = New GenericCommand
                    CfgPublic._oComando.Connection = CfgPublic._oConexao
                    CfgPublic._oComando.CommandText = StringConexao.StringLinhaProduto("")
                    ListarLinhas = CfgPublic._oAdo.GenericReadSql(dtDados, CfgPublic._oComando, "TB_LINHA_PRODUTO", Nothing, True) AndAlso _
                                    dtDados.Rows.Count > 0
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Reads every configuration row of the given section for the current store into a new
        ''' table; it returns True only when at least one row came back. Errors propagate unchanged.
        ''' </summary>
        Public Function ListarConfiguracao(ByRef dtDados As DataTable, sSecao As String) As Boolean
            ListarConfiguracao = False
            dtDados = Nothing
            Try
                ' Abre comando
                CfgPublic._oComando = New GenericCommand
                CfgPublic._oComando.Connection = CfgPublic._oConexao

                dtDados = New DataTable
                CfgPublic._oComando.CommandText = ClassComando.SelectConfiguracao(Almevik.ProPublicas.sCodLoja, sSecao)
                ListarConfiguracao = CfgPublic._oAdo.GenericReadSql(dtDados, CfgPublic._oComando, "TB_CONFIGURACAO", Nothing, True) AndAlso _
                                     dtDados.Rows.Count > 0

            Catch ex As Exception
                Throw
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Shared state used by the form and by CadastrarDadosTEF; since every field is Shared, all
    ''' open instances of the form use the same command, connection and tables.
    ''' </summary>
    Public Class CfgPublic
        Public Shared _oComando As GenericCommand                   ' Comando de Conexao ao BD 
        Public Shared _oAdo As New GenericSql                       ' Acesso ao Banco de Dados
        Public Shared _oConexao As Object = New Object              ' Conexao de Banco de Daods
        Public Shared _oData As New Auxiliares.Data
        Public Shared _strServer As Util.Server = New Util.Server
        Public Shared _dtDados As DataTable = Nothing
        Public Shared _dtLinhas As DataTable = Nothing
        Public Shared _sTerminal As String = ""

        ''' <summary>
        ''' Replaces every shared object and clears both tables; it is called on each form load.
        ''' </summary>
        Public Shared Sub Iniciar()
            _oAdo = New GenericSql                       ' Acesso ao Banco de Dados
            _oComando = Nothing
            _oConexao = New Object                       ' Conexao de Banco de Daods
            _strServer = New Util.Server
            _dtDados = Nothing
            _dtLinhas = Nothing
        End Sub

        '' --------------------------------------------
        '' EXECUTANDO COMANDOS NO BANCO DE DADOS 
        '' --------------------------------------------

        Public Shared Function RetornaInf(dtDados As DataTable,
                                          sSecao As String,
                                          sChave As String,
                                          oGP As GrupoProduto(),
                                          ByRef iValor As Integer?,
                                          sTipo As String,
                                          Optional sTerminal As String = "") As Boolean
            ' Returns True when a matching entry exists, even if its value is not among the
            ' current groups. iValor is always reset to Nothing first, and only the first match is
            ' used.
            RetornaInf = False
            Try
                iValor = Nothing
                Dim dr As System.Data.DataRow() = dtDados.Select("dsc_secao = '" & sSecao & "' and " & _
                                                                 "dsc_chave = '" & sChave & "' and " & _
                                                                 "flg_tipo = '" & sTipo & "' and " & _
                                                                 "cod_terminal = '" & sTerminal & "'")
                If dr IsNot Nothing AndAlso dr.Length > 0 Then
                    RetornaInf = True
                    ' The stored value is kept only while it is still one of the ids in oGP.
                    ' Otherwise the cell stays empty, counts as unset, and is dropped on the next
                    ' save. When oGP is Nothing, the cell stays empty as well.
                    If oGP IsNot Nothing AndAlso oGP.ToList.FindIndex(Function(lstkey) lstkey.id = dr(0)("DSC_VALOR").ToString) >= 0 Then
                        iValor = dr(0)("DSC_VALOR").ToString
                    End If
                End If
            Catch ex As Exception
                Throw New Exception("RetornaInf - " & vbNewLine & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Deletes all configuration rows of the section for the current store; GravarDados relies
        ''' on this to drop the old mappings before rewriting them. The caller does not check the
        ''' returned result.
        ''' </summary>
        Public Shared Function DeletarInfDados(sSecao) As Boolean
            DeletarInfDados = False
            Try
                _oComando = New GenericCommand
                _oComando.Connection = _oConexao

                _oComando.CommandText = ClassComando.DeletaSecaoConfiguracao(Almevik.ProPublicas.sCodLoja, sSecao)

                DeletarInfDados = _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)

            Catch ex As Exception
                Throw New Exception("DeletarInfDados - " & vbNewLine & ex.Message)
            End Try
        End Function
    End Class
End Class
