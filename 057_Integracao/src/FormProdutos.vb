' Shows a grid that relates each row of dtADM (code, description, type) to a product from
' oProdutos, starts it from the saved mappings in oDadosProdutos, and writes edits back through
' oClassIntegracoes. The caller fills the public fields before the form loads. Load draws the
' grid, and DesenharTela then takes a tab-joined snapshot from MontaDadosString. F9 and F12
' compare that snapshot with the current grid to detect unsaved edits. F12 saves through
' GravarDados, F9 closes, F3 suggests products by matching words of each row's description against
' product names, and Delete clears product cells. Grid cells hold product codes, and the grid
' events swap names and codes for display and editing.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports Auxiliares
Public Class FormProdutos
    ''' <summary>
    ''' Owns the full mapping list DadosProdutos and PutIntegracoesDadosProdutos; GravarDados
    ''' updates that list alongside oDadosProdutos before saving.
    ''' </summary>
    Public oClassIntegracoes As ClassIntegracoes = Nothing
    ''' <summary>
    ''' Product catalogue. Its value list feeds the combo column, the code/name conversions in the
    ''' grid events and the suggestion search. When it is Nothing or empty, the combo column gets no
    ''' data source.
    ''' </summary>
    Public oProdutos As API.ClassRetornoProdutos = Nothing
    ''' <summary>
    ''' Rows to relate. DesenharTela reads COD_BANCO, DSC_BANCO and DSC_MODALIDADE from each one and
    ''' makes one grid row per data row.
    ''' </summary>
    Public dtADM As DataTable = Nothing
    ''' <summary>
    ''' Saved mappings for this integration, looked up by the row's COD_BANCO. Nothing is allowed;
    ''' GravarDados creates the list when the first mapping is added.
    ''' </summary>
    Public oDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos)
    ''' <summary>
    ''' Its EnumDescription becomes CodigoIntegracao and its name becomes DescricaoIntegracao on new
    ''' mappings. It also selects which entries in the shared list GravarDados removes.
    ''' </summary>
    Public oEnumIntegracao As ClassIntegracoes.enumIntegracao
    ''' <summary>
    ''' Only DataBase mode enables F12 and suggestions; File mode makes the product column
    ''' read-only.
    ''' </summary>
    Public tpConexao As Auxiliar.TipoConexao = Auxiliar.TipoConexao.DataBase
    Private oMSG As FrmShowAlert = Nothing
    ''' <summary>
    ''' Set only when F9 is confirmed; FormClosing cancels every other close.
    ''' </summary>
    Private _bClose As Boolean = False
    ''' <summary>
    ''' Snapshot from MontaDadosString, taken after drawing and after each successful save; when it
    ''' differs from a fresh snapshot, the grid has unsaved edits.
    ''' </summary>
    Private _sGuardaDados As String = ""
    ''' <summary>
    ''' Anchors the designer controls so the grid absorbs resizing; MinimumSize fixes the designer
    ''' size as the smallest the form can be.
    ''' </summary>
    Sub New()
        MyBase.New()
        InitializeComponent()
        Dim oCtl As Control
        Dim sClass As String = ""
        ' KeyPreview lets FormProdutos_KeyDown see F3, F9, F12 and Delete even while the grid has
        ' focus.
        Me.KeyPreview = True
        Me.MinimizeBox = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Relacionar Produtos"
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False
        Me.ControlBox = True
        ' Only top-level controls are visited. Labels match by exact type; the rest match by a
        ' case-insensitive substring of the full type name.
        For Each oCtl In Me.Controls
            sClass = oCtl.GetType.ToString
            ' Labels other than the one reading pbm get Left only, so with neither Top nor Bottom
            ' they float vertically as the form grows instead of staying pinned.
            If oCtl.GetType Is GetType(Label) Then
                If DirectCast(oCtl, Label).Text.ToLower = "pbm" Then
                    DirectCast(oCtl, Label).Anchor = AnchorStyles.Top + AnchorStyles.Left
                Else
                    DirectCast(oCtl, Label).Anchor = AnchorStyles.Left 'Crescimento da pagina
                End If
            ElseIf sClass.IndexOf("textbox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oCtl, TextBox).Anchor = AnchorStyles.Left + AnchorStyles.Right
            ElseIf sClass.IndexOf("button", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(oCtl, Button).Anchor = AnchorStyles.Top + AnchorStyles.Left  'Crescimento da pagina
            ElseIf sClass.IndexOf("combobox", StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If DirectCast(oCtl, ComboBox).Name.ToLower = "pbmcombobox" Then
                    DirectCast(oCtl, ComboBox).Anchor = AnchorStyles.Top + AnchorStyles.Left + _
                                                                      AnchorStyles.Right   'Crescimento da pagina
                Else
                    DirectCast(oCtl, ComboBox).Anchor = AnchorStyles.Left + _
                                                                      AnchorStyles.Right  'Crescimento da Pagina pelo lado direito
                End If
            End If
        Next
        ' Set after the loop, so these explicit anchors replace whatever the loop gave. The grid
        ' stretches on all sides while the frame lines follow the edges.
        dgvGrupos.Anchor = AnchorStyles.Top + AnchorStyles.Left +
                            AnchorStyles.Right + AnchorStyles.Bottom 'Crescimento da pagina
        lblTopLine.Anchor = AnchorStyles.Top + AnchorStyles.Left +
                            AnchorStyles.Right 'Crescimento da pagina
        lblLeftLine.Anchor = AnchorStyles.Top + AnchorStyles.Bottom +
                            AnchorStyles.Left

        lblRightLine.Anchor = AnchorStyles.Top + AnchorStyles.Bottom +
                            AnchorStyles.Right 'Crescimento da pagina
        lblMiddleLine.Anchor = AnchorStyles.Left + AnchorStyles.Right +
                            AnchorStyles.Bottom 'Crescimento da pagina
        lblBottomLine.Anchor = AnchorStyles.Left + AnchorStyles.Right +
                            AnchorStyles.Bottom 'Crescimento da pagina
        ' Bottom alone keeps the button on the bottom edge and lets it float horizontally as the
        ' width changes.
        F12Button.Anchor = AnchorStyles.Bottom 'Crescimento da pagina
    End Sub
#Region " Controles "
    ''' <summary>
    ''' Intercepts one system-command value. Instead of passing it to the base handler, it calls
    ''' MostrarDesktop and returns, so the default action for that command never runs.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case &H112
                If m.WParam.ToInt32 = &HF020 Then
                    Auxiliares.Publicas.objAUX.MostrarDesktop()
                    Return
                End If
        End Select
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' ORs one extra bit into the window class style before the handle is created; the base style
    ''' bits are kept.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or &H200
            Return cp
        End Get
    End Property
    ''' <summary>
    ''' Both buttons are disabled first, so a second click or key press during the confirm dialog
    ''' fails the Enabled check and is ignored.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ButtonSugestao.Enabled = F12Button.Enabled
                Dim iRe As System.Windows.Forms.DialogResult = DialogResult.Yes
                ' Asks only when the grid differs from the last snapshot. The default button is
                ' the second one (No), so pressing Enter keeps the form open.
                If _sGuardaDados <> MontaDadosString() Then
                    iRe = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & Chr(13) & "Confirma ?", _
                        "Atenção", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2)
                End If
                If iRe = Windows.Forms.DialogResult.Yes Then
                    _bClose = True
                    Me.Close()
                Else
                    F9Button.Enabled = True
                    ' Re-enabled according to the connection mode, the same way Load does it.
                    F12Button.Enabled = (tpConexao = Auxiliar.TipoConexao.DataBase)
                    ButtonSugestao.Enabled = F12Button.Enabled
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F9Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = (tpConexao = Auxiliar.TipoConexao.DataBase)
            ButtonSugestao.Enabled = F12Button.Enabled
        End Try
    End Sub
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F9Button.Enabled = False
                F12Button.Enabled = False
                ButtonSugestao.Enabled = F12Button.Enabled
                ' Saves only when the snapshot differs; with an unchanged grid, F12 does nothing
                ' but the focus move in Finally.
                If _sGuardaDados <> MontaDadosString() Then
                    GravarDados()
                End If
                F9Button.Enabled = True
                F12Button.Enabled = (tpConexao = Auxiliar.TipoConexao.DataBase)
                ButtonSugestao.Enabled = F12Button.Enabled
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
            F12Button.Enabled = (tpConexao = Auxiliar.TipoConexao.DataBase)
            ButtonSugestao.Enabled = F12Button.Enabled
        Finally
            ' Returns focus to the current row's product cell so keyboard work resumes where it
            ' was.
            If F9Button.Enabled Then
                If Not (dgvGrupos.CurrentRow Is Nothing) Then
                    If dgvGrupos.CurrentRow.Index > -1 Then
                        dgvGrupos.Select()
                        dgvGrupos.Focus()
                        dgvGrupos.CurrentCell = dgvGrupos.Rows(dgvGrupos.CurrentRow.Index).Cells("cmbGrupoProduto")
                    End If
                End If
            End If
        End Try
    End Sub
    Private Sub ButtonSugestao_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSugestao.Click
        Dim oSM As New Auxiliares.SMessages
        Dim oRes As DialogResult
        Dim sRet As String = ""

        oRes = oSM.SvMsgBox("Atenção", "Sugerir Produtos para as Administradoras", MessageBoxIcon.Question, "Ignore;Yes;No;Cancel", "Selecionado;Em Branco;Todos;Cancelar", Me, System.Windows.Forms.DialogResult.Ignore, System.Drawing.ContentAlignment.MiddleCenter)

        Select Case oRes
            Case DialogResult.Yes
                sRet = "B"
            Case DialogResult.No
                sRet = "T"
            Case DialogResult.Ignore
                sRet = "S"
        End Select
        If sRet <> String.Empty Then
            SugerirProdutoCell(sRet)
        End If
    End Sub
    ''' <summary>
    ''' Acts only when the grid has focus and the current cell is in the product column. bControl
    ''' true clears every row, false only the current one. ForeColor goes back to black, undoing the
    ''' red that suggestions set.
    ''' </summary>
    Private Sub DeletarProdutoCell(ByVal bControl As Boolean)
        If Me.ActiveControl Is dgvGrupos AndAlso Not (dgvGrupos.CurrentCell Is Nothing) Then
            If dgvGrupos.CurrentCell.ColumnIndex = dgvGrupos.Columns("cmbGrupoProduto").Index Then
                If Not bControl Then
                    If If(dgvGrupos.Rows(dgvGrupos.CurrentCell.RowIndex).Cells("cmbGrupoProduto").Value, "").ToString.Trim <> String.Empty Then
                        dgvGrupos.Rows(dgvGrupos.CurrentCell.RowIndex).Cells("cmbGrupoProduto").Value = Nothing
                        dgvGrupos.Rows(dgvGrupos.CurrentCell.RowIndex).Cells("cmbGrupoProduto").Style.ForeColor = Color.Black
                    End If
                Else
                    For Each oRow As DataGridViewRow In dgvGrupos.Rows
                        If If(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim <> String.Empty Then
                            oRow.Cells("cmbGrupoProduto").Value = Nothing
                            oRow.Cells("cmbGrupoProduto").Style.ForeColor = Color.Black
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch: three read-only text columns and one combo column whose cell
    ''' values are product codes. The combo is bound only when the catalogue has items.
    ''' </summary>
    Private Sub DesenharTela(ByVal dtDados As DataTable)
        Dim oPRODUTOS As New DataGridViewComboBoxColumn()
        dgvGrupos.Columns.Clear()
        dgvGrupos.Rows.Clear()
        dgvGrupos.RowHeadersVisible = False
        dgvGrupos.AllowUserToAddRows = False
        oPRODUTOS.HeaderText = "Produtos"
        oPRODUTOS.Name = "cmbGrupoProduto"
        If Not (Me.oProdutos Is Nothing) Then
            If Me.oProdutos.value.Count > 0 Then
                oPRODUTOS.ValueMember = "Codigo"
                oPRODUTOS.DisplayMember = "Nome"
                oPRODUTOS.DataSource = Me.oProdutos.value
                ' Mono's grid ends the edit under way when the form's BindingContext is first made, which the
                ' editing box's list asks for: it is made here.
                dgvGrupos.BindingContext = Me.BindingContext
            End If
        End If
        oPRODUTOS.DropDownWidth = 250
        dgvGrupos.Columns.Add("COD_BANCO", "Código")
        dgvGrupos.Columns.Add("DSC_BANCO", "Descrição")
        dgvGrupos.Columns.Add("DSC_MODALIDADE", "Tipo")
        dgvGrupos.Columns.Add(oPRODUTOS)

        With dgvGrupos.Columns("COD_BANCO")
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .ReadOnly = True
            .Width = 60
        End With

        With dgvGrupos.Columns("DSC_BANCO")
            .ReadOnly = True
            .Width = 135
        End With

        With dgvGrupos.Columns("DSC_MODALIDADE")
            .ReadOnly = True
            .Width = 80
        End With

        With dgvGrupos.Columns("cmbGrupoProduto")
            ' File mode leaves products visible but not editable.
            .ReadOnly = (tpConexao = Auxiliar.TipoConexao.File)
            .Width = 150
        End With

        dgvGrupos.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        If Not (dtDados Is Nothing) Then
            If dtDados.Rows.Count > 0 Then
                Dim sCOD_BANCO As String = ""
                Dim iRows As Integer = dgvGrupos.Rows.Count
                ' Rows were cleared above, so iRows is 0 and the loop adds exactly
                ' dtDados.Rows.Count rows; for example, 5 data rows add rows 0 to 4.
                For iRet As Integer = 0 To dtDados.Rows.Count - 1 - iRows
                    dgvGrupos.Rows.Add()
                Next
                Dim iRow As Integer = 0
                For Each oRow As DataRow In dtDados.Rows
                    sCOD_BANCO = (oRow("COD_BANCO").ToString).Trim

                    ' Ten extra pixels per row leave room for the wrapped text enabled above.
                    dgvGrupos.Rows(iRow).Height = dgvGrupos.Rows(iRow).Height + 10
                    dgvGrupos.Rows(iRow).Cells("COD_BANCO").Value = sCOD_BANCO
                    dgvGrupos.Rows(iRow).Cells("DSC_BANCO").Value = (oRow("DSC_BANCO").ToString).Trim
                    dgvGrupos.Rows(iRow).Cells("DSC_MODALIDADE").Value = (oRow("DSC_MODALIDADE").ToString).Trim

                    ' Two lookups: first the mapping for this COD_BANCO, then the position of its
                    ' Codigo in the catalogue. A mapping whose code is missing from the catalogue
                    ' leaves the cell empty.
                    If Not (oDadosProdutos Is Nothing) Then
                        Dim iPosMarca As Integer = oDadosProdutos.FindIndex(Function(oItem) oItem.CodigoWelsarel = sCOD_BANCO)

                        If iPosMarca > -1 Then
                            iPosMarca = Me.oProdutos.value.FindIndex(Function(oItem) oItem.Codigo = oDadosProdutos(iPosMarca).Codigo)
                        End If

                        If iPosMarca > -1 Then
                            dgvGrupos.Rows(iRow).Cells("cmbGrupoProduto").Value = Me.oProdutos.value(iPosMarca).Codigo
                        End If
                    End If

                    iRow += 1
                Next

                ' Starts the user on the first row's product cell.
                dgvGrupos.CurrentCell = dgvGrupos.Rows(0).Cells("cmbGrupoProduto")
            End If
        End If

        ' Taken last, so a freshly drawn grid counts as unchanged.
        _sGuardaDados = MontaDadosString()
    End Sub
    Private Sub dgvGrupos_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgvGrupos.EditingControlShowing
        ' Mono's editing box starts on the list's first product and hands back the picked name, and its grid shows
        ' the code: the box starts on the cell's product, the name becomes the code and the code is shown by name.
        If TypeOf dgvGrupos.EditingControl Is ComboBox AndAlso Me.oProdutos IsNot Nothing Then
            ' FindIndex gives -1 for an empty or unknown cell, which leaves the box with no
            ' selection.
            DirectCast(dgvGrupos.EditingControl, ComboBox).SelectedIndex = Me.oProdutos.value.FindIndex(Function(oItem) oItem.Codigo.ToString = If(dgvGrupos.CurrentCell.Value, "").ToString)
        End If
    End Sub
    Private Sub dgvGrupos_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvGrupos.CellValueChanged
        If e.RowIndex > -1 AndAlso dgvGrupos.Columns(e.ColumnIndex).Name = "cmbGrupoProduto" AndAlso Me.oProdutos IsNot Nothing Then
            ' Assigning the code raises this event again. The second pass stops unless the code
            ' text also equals some product name.
            Dim iPos As Integer = Me.oProdutos.value.FindIndex(Function(oItem) oItem.Nome = If(dgvGrupos(e.ColumnIndex, e.RowIndex).Value, "").ToString)
            If iPos > -1 Then dgvGrupos(e.ColumnIndex, e.RowIndex).Value = Me.oProdutos.value(iPos).Codigo
        End If
    End Sub
    Private Sub dgvGrupos_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgvGrupos.CellFormatting
        If e.RowIndex > -1 AndAlso dgvGrupos.Columns(e.ColumnIndex).Name = "cmbGrupoProduto" AndAlso Me.oProdutos IsNot Nothing Then
            Dim iPos As Integer = Me.oProdutos.value.FindIndex(Function(oItem) oItem.Codigo.ToString = If(e.Value, "").ToString)
            ' Only the display changes; the cell keeps the code. Codes not found in the catalogue
            ' are shown as they are.
            If iPos > -1 Then e.Value = Me.oProdutos.value(iPos).Nome : e.FormattingApplied = True
        End If
    End Sub
    Private Sub FormProdutos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancels any close not started by a confirmed F9, including the title-bar close box.
        If Not _bClose Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Resets the close flag, so a reused instance again needs F9 to close, then draws the grid
    ''' from dtADM.
    ''' </summary>
    Private Sub FormProdutos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        _bClose = False
        F12Button.Enabled = (tpConexao = Auxiliar.TipoConexao.DataBase)
        ButtonSugestao.Enabled = F12Button.Enabled
        DesenharTela(dtADM)
    End Sub
    ''' <summary>
    ''' Walks every grid row and reconciles both mapping lists: a blank product removes the row's
    ''' mapping, a chosen product updates or adds it. A new entry goes into oDadosProdutos, and the
    ''' same instance goes into oClassIntegracoes.DadosProdutos. The local list is then passed to
    ''' PutIntegracoesDadosProdutos.
    ''' </summary>
    Private Sub GravarDados()
        Try
            ' The progress message is closed in Finally whether or not the save fails.
            Auxiliar.IniciaShow(oMSG, "Gravando Informações !", Me, 0, True)
            For Each oRow As DataGridViewRow In dgvGrupos.Rows
                Dim iPos As Integer = -1
                Dim sCOD_BANCO As String = oRow.Cells("COD_BANCO").Value.ToString.Trim
                Dim sVAL_GRUPO As String = (Auxiliares.Publicas.objAUX.GetValueNothing(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim)

                If Not (oDadosProdutos Is Nothing) Then
                    iPos = oDadosProdutos.FindIndex(Function(oItem) oItem.CodigoWelsarel = sCOD_BANCO)
                End If

                If sVAL_GRUPO = "" Then
                    If iPos > -1 Then
                        oDadosProdutos.RemoveAt(iPos)
                        ' The shared list is matched on both the integration code and COD_BANCO,
                        ' so only this integration's entry for the row is removed.
                        iPos = oClassIntegracoes.DadosProdutos.FindIndex(Function(oItem) oItem.CodigoIntegracao = Auxiliares.Publicas.EnumDescription(oEnumIntegracao) AndAlso oItem.CodigoWelsarel = sCOD_BANCO)
                        If iPos > -1 Then
                            oClassIntegracoes.DadosProdutos.RemoveAt(iPos)
                        End If
                    End If
                Else
                    If iPos > -1 Then
                        ' Existing mapping: only its product code changes.
                        oDadosProdutos(iPos).Codigo = sVAL_GRUPO
                    Else
                        If oDadosProdutos Is Nothing Then
                            oDadosProdutos = New System.Collections.Generic.List(Of ClassIntegracoes.IntegracoesDadosProdutos)
                        End If
                        oDadosProdutos.Add(New ClassIntegracoes.IntegracoesDadosProdutos() With {.Codigo = sVAL_GRUPO,
                                                                     .CodigoIntegracao = Auxiliares.Publicas.EnumDescription(oEnumIntegracao),
                                                                     .CodigoWelsarel = sCOD_BANCO,
                                                                     .DescricaoIntegracao = oEnumIntegracao.ToString})

                        If oClassIntegracoes.DadosProdutos Is Nothing Then
                            oClassIntegracoes.DadosProdutos = New System.Collections.Generic.List(Of ClassIntegracoes.IntegracoesDadosProdutos)
                        End If

                        oClassIntegracoes.DadosProdutos.Add(oDadosProdutos(oDadosProdutos.Count - 1))
                    End If
                End If
            Next

            oClassIntegracoes.PutIntegracoesDadosProdutos(oDadosProdutos)
        Catch ex As Exception
            MessageBox.Show(Me, "GravarDados: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Leaving here skips the snapshot below, so the grid still counts as changed and F9
            ' will warn.
            Exit Sub
        Finally
            Auxiliar.FechaShowAndNull(oMSG)
        End Try
        ' Retaken after the Finally, only when the save completed without an error.
        _sGuardaDados = MontaDadosString()
    End Sub
    ''' <summary>
    ''' Builds the change-detection text: COD_BANCO, DSC_BANCO and the product code of each row,
    ''' each followed by a tab. Example: a row 001, BANCO X, code 5 adds 001&lt;tab&gt;BANCO
    ''' X&lt;tab&gt;5&lt;tab&gt;, and a blank product adds an empty field. DSC_MODALIDADE is not
    ''' included.
    ''' </summary>
    Private Function MontaDadosString() As String
        MontaDadosString = ""
        For Each oRow As DataGridViewRow In dgvGrupos.Rows
            MontaDadosString += oRow.Cells("COD_BANCO").Value.ToString.Trim & Chr(9) &
                                oRow.Cells("DSC_BANCO").Value.ToString.Trim & Chr(9) &
                                (Auxiliares.Publicas.objAUX.GetValueNothing(oRow.Cells("cmbGrupoProduto").Value, "").ToString.Trim) & Chr(9)
        Next
    End Function
    ''' <summary>
    ''' Suggests a product code for the rows chosen by sFuncao: T for every row, S for the current
    ''' row only, B for rows whose product cell is blank. Any other letter skips all rows. A row is
    ''' skipped by blanking sMandante, which holds its DSC_BANCO text.
    ''' </summary>
    Private Sub SugerirProdutoCell(ByVal sFuncao As String)
        Dim oItems As List(Of API.Value)
        Dim sProxReg As String
        If dgvGrupos.Rows.Count > -1 Then
            sFuncao = If(sFuncao, "").Trim()
            For Each oRow As DataGridViewRow In dgvGrupos.Rows
                Dim sMandante As String = Nothing
                Dim sDesc As String = Nothing
                sMandante = oRow.Cells("dsc_banco").Value
                sMandante = If(sMandante, "").ToString.Trim()
                If sFuncao <> "T" Then
                    If sFuncao = "S" Then
                        If oRow.Index <> dgvGrupos.CurrentRow.Index Then
                            sMandante = ""
                        End If
                    ElseIf sFuncao = "B" Then
                        sProxReg = CStr(oRow.Cells("cmbGrupoProduto").Value)
                        sProxReg = If(sProxReg, "").ToString.Trim()
                        If sProxReg <> String.Empty Then
                            sMandante = ""
                        End If
                    Else
                        sMandante = ""
                    End If
                End If
                If sMandante <> String.Empty Then
                    sDesc = CStr(oRow.Cells("dsc_modalidade").Value)
                    sMandante = Auxiliares.Publicas.objSTR.SemAcento(sMandante).ToUpper
                    sDesc = Auxiliares.Publicas.objSTR.SemAcento(If(sDesc, "").ToString.Trim).ToUpper()
                    ' Both texts must be non-empty after accent removal and upper-casing. A
                    ' DSC_BANCO equal to DEBITO or CREDITO alone gets no suggestion.
                    If sMandante <> String.Empty AndAlso sDesc <> String.Empty AndAlso sMandante <> "DEBITO" AndAlso sMandante <> "CREDITO" Then
                        ' Padding puts a space after a trailing PAR so the replace can see it.
                        ' Example: VISA-PAR becomes VISA PAR plus spaces, then VISA PARC after the
                        ' replace and Trim.
                        sMandante = sMandante.Replace("-", " ").PadRight(200)
                        sMandante = sMandante.Replace(" PAR ", " PARC ").Trim
                        ' Candidates are the products of the same modality. Rows whose description
                        ' contains PARC keep only names with PARC; other rows drop names
                        ' containing PARC or CREDIA.
                        oItems = oProdutos.value.FindAll(Function(oItem) oItem.Modalidade = sDesc)
                        oItems = oItems.FindAll(Function(oItem)
                                                    If sMandante.IndexOf("PARC") > -1 Then
                                                        Return (oItem.Nome.IndexOf("PARC") > -1)
                                                    Else
                                                        Return (oItem.Nome.IndexOf("PARC") < 0 AndAlso oItem.Nome.IndexOf("CREDIA") < 0)
                                                    End If
                                                End Function)
                        If Not (oItems Is Nothing) Then
                            If oItems.Count > 0 Then
                                ' Sorting by Codigo makes any pick of the first match below take
                                ' the lowest code.
                                oItems = oItems.OrderBy(Function(oItem) oItem.Codigo).ToList()

                                'Força o cartão Maestro a ser pesquisado como Maestro
                                '------------------------------------------------------------
                                sMandante = sMandante.Replace("MAESTRO", "MAESTRO ").Replace("  ", " ").Trim
                                ' Splits a brand glued to the next word into separate search
                                ' words, e.g. MASTERCARDCREDITO becomes MASTERCARD CREDITO. The
                                ' double-space replace removes the extra space when the brand was
                                ' already followed by one.
                                sMandante = sMandante.Replace("MASTERCARD", "MASTERCARD ").Replace("  ", " ").Trim
                                '------------------------------------------------------------

                                Dim sWords() As String = sMandante.Split(" "c)

                                If Not (sWords Is Nothing) AndAlso sWords.Count > 0 Then
                                    Dim oItensCad As List(Of API.Value) = Nothing
                                    Dim sTexto As String = Nothing

                                    ' Each word narrows the candidates in turn, and words of two
                                    ' characters or fewer are skipped. A word matching several
                                    ' names narrows oItems to those names; a word matching none
                                    ' leaves oItems as it was.
                                    For iYWord As Integer = 0 To sWords.Count - 1
                                        sTexto = sWords(iYWord)

                                        If sTexto <> String.Empty AndAlso sTexto.Count > 2 Then
                                            oItensCad = oItems.FindAll(Function(oItem) oItem.Nome.IndexOf(sTexto) > -1)

                                            If Not (oItensCad Is Nothing) Then
                                                If oItensCad.Count > 0 Then
                                                    ' A single match is taken at once and ends the
                                                    ' search for this row.
                                                    If oItensCad.Count = 1 Then
                                                        sProxReg = CStr(oRow.Cells("cmbGrupoProduto").Value)
                                                        sProxReg = If(sProxReg, "").ToString.Trim()

                                                        oRow.Cells("cmbGrupoProduto").Value = oItensCad(0).Codigo

                                                        ' Red marks a changed suggestion. If the cell
                                                        ' already held that code, the color is left as it
                                                        ' was; for example, a cell holding 12 and a match of
                                                        ' 12 stays uncolored.
                                                        If sProxReg <> String.Empty AndAlso CDbl(sProxReg) = oItensCad(0).Codigo Then
                                                            Exit For
                                                        End If

                                                        oRow.Cells("cmbGrupoProduto").Style.ForeColor = Color.Red
                                                        Exit For
                                                    End If
                                                    oItems = oItensCad
                                                End If
                                            End If
                                        End If

                                        ' At the last word, the result of the most recently
                                        ' searched word is used, and its first item, the lowest
                                        ' code, is picked. Example: VISA matches codes 3, 7 and 9,
                                        ' and CARD matches 7 and 9, so code 7 is set. If the
                                        ' latest searched word matched nothing, no product is set.
                                        If iYWord = sWords.Count - 1 Then
                                            If Not (oItensCad Is Nothing) AndAlso oItensCad.Count > 0 Then
                                                sProxReg = CStr(oRow.Cells("cmbGrupoProduto").Value)
                                                sProxReg = If(sProxReg, "").ToString.Trim()

                                                oRow.Cells("cmbGrupoProduto").Value = oItensCad(0).Codigo

                                                If sProxReg <> String.Empty AndAlso CDbl(sProxReg) = oItensCad(0).Codigo Then
                                                    Exit For
                                                End If

                                                oRow.Cells("cmbGrupoProduto").Style.ForeColor = Color.Red
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub
#End Region
#Region " Teclas Especiais "
    ''' <summary>
    ''' The F9 and F12 handlers check their own Enabled state, while F3 is checked here. Delete with
    ''' Control held clears every product cell; without Control it clears only the current one.
    ''' </summary>
    Private Sub FormProdutos_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F12
                F12Button_Click(sender, New EventArgs())
            Case Keys.F9
                F9Button_Click(sender, New EventArgs())
            Case Keys.F3
                If ButtonSugestao.Enabled Then ButtonSugestao_Click(Nothing, Nothing)
            Case Keys.Delete
                DeletarProdutoCell(e.Modifiers = Keys.Control)
        End Select
    End Sub
#End Region
End Class
