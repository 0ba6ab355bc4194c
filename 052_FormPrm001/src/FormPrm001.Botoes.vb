' Handles the promotion form's toolbar buttons: activating a promotion, starting product entry,
' switching grid editing on and off, flagging rows, deleting, printing and abandoning changes.
' Each handler runs only while its button is enabled and disables it during the work, so repeated
' clicks or shortcut presses are ignored until it finishes. Handlers read the loaded promotion row
' in _drPromo and the checked mode radio button (line mode versus the product modes) to choose
' what to do. F3 and F9 call F4 first to leave grid editing before they reset the screen. Database
' commands are built by CommandPromocao into the shared _oComando and run through _oAdo.
Option Explicit On
Imports Conexao
Imports Auxiliares
Imports Almevik

Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on AtivaButton_Click can bind to its Click event.
    ''' </summary>
    Public WithEvents AtivaButton As System.Windows.Forms.Button

    Dim _arrSelect As ArrayList = New ArrayList
    Private _bAddProd As Boolean = False
    Private _bAddTab As Boolean = False
    Private _bRenvotra As Boolean = False
    ''' <summary>
    ''' True after F3 chose individual entry. F4 reads it to send focus back to the description box
    ''' when grid editing ends, and clears it when grid editing starts.
    ''' </summary>
    Private _bF3 As Boolean = False
    Private _bTrocou As Boolean = True
    Private _dtProduto As DataTable = New DataTable
    Private _dtQtd As DataTable = New DataTable
    ''' <summary>
    ''' A single executor shared by the activate, delete-check and other database calls in these
    ''' handlers.
    ''' </summary>
    Private _oAdo As ADOSeven.GenericSql = New ADOSeven.GenericSql
    Private _oMsg As FrmShowAlert = New FrmShowAlert
    Private EcommCheckBox As CheckBox = New CheckBox
    Private _sPerInd As String = New String(CType(String.Empty, Char()))
    Private _sLog As String = New String(CType(String.Empty, Char()))
    Private _sTipo As String = New String(CType(String.Empty, Char()))
    Private _sCodloja As String = New String(CType(String.Empty, Char()))
    Private _sValor As String = New String(CType(String.Empty, Char()))

    ''' <summary>
    ''' ORs one extra class-style bit onto the parameters the base form supplies, so the bits
    ''' already set stay in place.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cpOriginal As CreateParams = MyBase.CreateParams
            cpOriginal.ClassStyle = cpOriginal.ClassStyle Or &H200
            Return cpOriginal
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        With Me
            .ControlBox = True
            ' Lets the form see key strokes before the focused child control does.
            .KeyPreview = True
            .MinimizeBox = True
            .MaximizeBox = True
            .Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
            .ShowIcon = True
            .StartPosition = FormStartPosition.CenterScreen
            .Text = "Promoção"
            ' Taken after InitializeComponent has set the designed size, so the window can grow
            ' but never shrink below its layout.
            .MinimumSize = New System.Drawing.Size(.Width, .Height)
            .ShowInTaskbar = True
        End With
    End Sub

    ''' <summary>
    ''' Acts only on a promotion whose status is E. For any other status, or when no promotion is
    ''' loaded, the click just re-enables the button.
    ''' </summary>
    Private Sub AtivaButton_Click(sender As Object, e As EventArgs) Handles AtivaButton.Click
        Try
            If AtivaButton.Enabled Then
                AtivaButton.Enabled = False
                If _drPromo IsNot Nothing Then
                    If _drPromo.Item("STATUS_PROMOCAO").ToString.Trim = "E" Then
                        _oComando.CommandText = CommandPromocao.UpdateLoja(CType(_drPromo.Item("COD_PROMOCAO"), String), "A")
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            ' The log entry is written only when the update succeeds. It is dated
                            ' with the company's billing date and keyed by the promotion code.
                            Util.Registra_Ocor("Usuário Ativou Tabela " & _drPromo.Item("COD_PROMOCAO"), Publicas.objDATA.DToST(CDate(Publicas.drEmpresa.Item("DTA_FATURAMENTO")), False), ProPublicas.sCodLoja, "M", CType(_drPromo.Item("COD_PROMOCAO"), String), ProPublicas.sUser, Nothing)
                            StatusLabel.Text = "ATIVA"
                            ' Updating the cached row keeps later checks, such as F6's prompt
                            ' wording and a second click here, in line with the database without a
                            ' reload.
                            _drPromo.Item("STATUS_PROMOCAO") = "A"
                        Else
                            MessageBox.Show(Me, "Não Foi Possível Ativar a Tabela de Promoção!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
                AtivaButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AtivaButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Starts product entry. It first leaves grid editing through F4 if the grid is active, then
    ''' clears the entry fields with LimpaTela(False).
    ''' </summary>
    Private Sub F3Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F3Button.Click
        Dim drResult As DialogResult = Nothing
        Dim Mensagem As SMessages = New SMessages
        Try
            If F3Button.Enabled Then
                F3Button.Select()
                F3Button.Enabled = False
                If ProdutoDataGridView.Enabled Then
                    F4Button_Click(sender, New EventArgs)
                End If
                LimpaTela(False)
                ' Line mode skips the question and forces No, so lines are always added one at a
                ' time.
                If Not LinhaRadioButton.Checked Then
                    drResult = Mensagem.SvMsgBox("Atenção", "Incluir Produtos!", MessageBoxIcon.Question, "No;Yes;", "Individual;Seleção;", Me, DialogResult.No, ContentAlignment.MiddleCenter)
                Else
                    drResult = DialogResult.No
                End If
                ' Any result other than Yes, including the dialog's default No, means individual
                ' entry: the description box is emptied and focused and _sValor is cleared. Yes
                ' runs bulk selection through AdicionarProdSel.
                If drResult <> DialogResult.Yes Then
                    _bF3 = True
                    Habilita()
                    DescricaoTextBox.Text = String.Empty
                    DescricaoTextBox.Select()
                    _sValor = String.Empty
                Else
                    _bF3 = False
                    Habilita()
                    AdicionarProdSel()
                End If
            End If
        Catch exF3 As Exception
            MessageBox.Show(Me, exF3.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F3Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Switches the product grid between editing and read-only, and Habilita then recomputes the
    ''' other controls. With an empty grid nothing is switched and focus goes to Tabela2TextBox.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F4Button.Click
        Dim iRow As Int32
        Try
            If F4Button.Enabled Then
                F4Button.Select()
                F4Button.Enabled = False
                If ProdutoDataGridView.Rows.Count > 0 Then
                    ' The row is captured before the switch so that, on entering edit mode, the
                    ' caret lands on the same row.
                    iRow = ProdutoDataGridView.CurrentCell.RowIndex
                    ProdutoDataGridView.Enabled = Not ProdutoDataGridView.Enabled
                    Habilita()
                    If ProdutoDataGridView.Enabled Then
                        If _bF3 Then
                            _bF3 = False
                        End If
                        ProdutoDataGridView.Select()
                        If ProdutoDataGridView.RowCount > 0 Then
                            ' The editable column depends on the mode. Line mode uses the line
                            ' discount column, discount mode uses Desconto, quantity mode uses
                            ' Compre, and final-price mode or no mode uses Final_visual. For
                            ' example, row 3 in quantity mode selects row 3's Compre cell.
                            If LinhaRadioButton.Checked = True Then
                                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iRow).Cells(ColunasLinha.Desconto)
                                ProdutoDataGridView.Rows(iRow).Cells(ColunasLinha.Desconto).Selected = True
                            ElseIf DescontoRadioButton.Checked = True Then
                                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iRow).Cells(Colunas.Desconto)
                                ProdutoDataGridView.Rows(iRow).Cells(Colunas.Desconto).Selected = True
                            ElseIf PrecoFinalRadioButton.Checked = True Then
                                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iRow).Cells(Colunas.Final_visual)
                                ProdutoDataGridView.Rows(iRow).Cells(Colunas.Final_visual).Selected = True
                            ElseIf QtdRadionButton.Checked = True Then
                                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iRow).Cells(Colunas.Compre)
                                ProdutoDataGridView.Rows(iRow).Cells(Colunas.Compre).Selected = True
                            Else
                                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(iRow).Cells(Colunas.Final_visual)
                                ProdutoDataGridView.Rows(iRow).Cells(Colunas.Final_visual).Selected = True
                            End If
                        End If
                    ElseIf _bF3 AndAlso DescricaoTextBox.Enabled Then
                        DescricaoTextBox.Select()
                    Else
                        Tabela2TextBox.Select()
                    End If
                Else
                    Tabela2TextBox.Select()
                End If
                F4Button.Enabled = True
            End If
        Catch exF4 As Exception
            MessageBox.Show(Me, exF4.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F4Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Inverts the CHK flag of the current row only while the grid is in edit mode, so a checked
    ''' row becomes unchecked and the reverse. Focus then goes back to the grid.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Dim iRow As Int32 = -1
        Try
            If F5Button.Enabled Then
                F5Button.Enabled = False
                If ProdutoDataGridView.Enabled Then
                    iRow = ProdutoDataGridView.CurrentRow.Index
                    If iRow >= 0 Then
                        ProdutoDataGridView.Rows(iRow).Cells("CHK").Value = Not ProdutoDataGridView.Rows(iRow).Cells("CHK").Value
                    End If
                End If
                F5Button.Enabled = True
                ProdutoDataGridView.Select()
            End If
        Catch exF5 As Exception
            MessageBox.Show(Me, exF5.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the loaded promotion after confirmation. A status E promotion gets
    ''' database-elimination wording and a second prompt naming the table from Tabela1TextBox. Every
    ''' prompt defaults to No.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim dtCliente As DataTable = New DataTable
        Dim sMsgExcla As String = New String(CType(String.Empty, Char()))
        Dim bF6 As Boolean
        Try
            If F6Button.Enabled Then
                F6Button.Select()
                F6Button.Enabled = False
                If _drPromo IsNot Nothing Then
                    If _drPromo.Item("STATUS_PROMOCAO").ToString.Trim = "E" Then
                        sMsgExcla = "Confirma Eliminação da Tabela de Promoção do Banco de Dados ?"
                    Else
                        sMsgExcla = "Confirma Exclusão da Tabela de Promoção ?"
                    End If
                    bF6 = MessageBox.Show(sMsgExcla, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
                    If bF6 Then
                        If _drPromo.Item("STATUS_PROMOCAO").ToString.Trim = "E" Then
                            bF6 = MessageBox.Show(String.Concat("Confirma Eliminação da Tabela ", Trim(Tabela1TextBox.Text), " do Banco de Dados ?"), "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
                        End If
                    End If
                    ' Before deleting, it asks which clients use this table. A non-empty CLIENTE
                    ' value in the first row, shown as the count of linked clients, blocks the
                    ' delete. A failed read or an empty result lets the delete go ahead.
                    If bF6 Then
                        _oComando.CommandText = CommandPromocao.Promo_Cliente(Trim(Tabela1TextBox.Text))
                        If _oAdo.GenericReadSql(dtCliente, _oComando, "Cliente", Nothing, True) Then
                            If dtCliente.Rows.Count > 0 Then
                                If dtCliente.Rows(0).Item("CLIENTE") <> String.Empty Then
                                    MessageBox.Show(Me, "Tabela de Promoção Vinculada à " & dtCliente.Rows(0).Item("CLIENTE") & " Cliente(s), Não é Possível Excluí-la !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    F6Button.Enabled = True
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' When DeleteTabela succeeds, the screen is fully cleared, the grid is
                        ' emptied and the control states are recomputed before the success
                        ' message.
                        If DeleteTabela() Then
                            LimpaTela(True)
                            LimpaGrid()
                            Habilita()
                            MessageBox.Show("Tabela Deletada Com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If
                    Else
                        F6Button.Enabled = True
                    End If
                End If
            End If
        Catch exF6 As Exception
            MessageBox.Show(Me, exF6.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the promotion print dialog modally, but only with a loaded promotion and at least one
    ''' grid row. It passes the promotion row and the live grid itself, with type L in line mode and
    ''' P otherwise.
    ''' </summary>
    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim form As FormPromoImp = New FormPromoImp
        Try
            If F7Button.Enabled Then
                F7Button.Select()
                F7Button.Enabled = False
                If _drPromo IsNot Nothing Then
                    If ProdutoDataGridView.Rows.Count > 0 Then
                        form.drPromoImp = _drPromo
                        form.dgProduto = ProdutoDataGridView
                        If LinhaRadioButton.Checked Then
                            form.sTipo = "L"
                        Else
                            form.sTipo = "P"
                        End If
                        form.ShowDialog(Me)
                    End If
                End If
                F7Button.Enabled = True
            End If
        Catch exF7 As Exception
            MessageBox.Show(Me, exF7.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Disposed in Finally, so the dialog instance is released even when it was never shown
            ' or an error occurred.
            form.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Discarding changes needs confirmation, defaulting to No, only when a promotion is loaded.
    ''' Otherwise it proceeds at once.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Dim bF9 As Boolean = False
        Try
            If F9Button.Enabled Then
                F9Button.Select()
                If _drPromo IsNot Nothing Then
                    If MessageBox.Show(Me, "Confirma Abandono das Alterações ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        bF9 = True
                    End If
                Else
                    bF9 = True
                End If
                If bF9 Then
                    F9Button.Enabled = False
                    ' With no promotion loaded and no new table being added there is nothing to
                    ' reset, so the form closes. In every other case grid editing is left through
                    ' F4 and IniciarTela(True) rebuilds the screen.
                    If _drPromo Is Nothing AndAlso Not _bAddTab Then
                        Me.Close()
                    Else
                        If ProdutoDataGridView.Enabled Then
                            F4Button_Click(sender, New EventArgs)
                        End If
                        IniciarTela(True)
                    End If
                    F9Button.Enabled = True
                End If
            End If
        Catch exF9 As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, exF9.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

End Class
