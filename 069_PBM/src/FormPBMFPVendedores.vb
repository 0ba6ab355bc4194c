' Shows one grid row per system user so each can be given a code and password for the PBM named in
' _sDsPBM, and keeps the form open until the user leaves through F9. On load, CarregaDados fills
' the user table, and DesenharTela builds the grid, reads the stored values and records a
' tab-separated snapshot of them through MontaDadosString. F9 and F12 compare that snapshot with a
' fresh one to detect edits: F9 asks for confirmation before discarding changes, and F12 hands the
' changed data to GravarDados. GravarDados writes in the background and re-enables the buttons
' when it finishes.
Imports System.Windows.Forms.DataGridView
Imports System.Threading.Tasks
Imports Almevik
Imports Auxiliares
Public Class FormPBMFPVendedores
    ''' <summary>
    ''' FormClosing cancels every close while this is False, and only a confirmed F9 sets it, so the
    ''' window's close box does not close the form.
    ''' </summary>
    Private _bClose As Boolean = False
    Private _dtDados As DataTable
    Private _sDsPBM As String = "Farmacia Popular"
    ''' <summary>
    ''' Snapshot of the grid as built by MontaDadosString, taken after loading and after a
    ''' successful save; any difference from a fresh snapshot means unsaved edits.
    ''' </summary>
    Private _sGuardaDados As String = ""

    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim sCtrl As String = ""

        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Configurar Vendedores"
        ' The designer size becomes the minimum, so the anchored layout below can only grow.
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)

        'Configurar os Controles da Pesquisa
        For Each o As Control In Me.Controls
            sCtrl = o.GetType.ToString()

            If o.GetType Is GetType(Label) Then
                If DirectCast(o, Label).Text.ToLower = "pbm" Then
                    DirectCast(o, Label).Anchor = AnchorStyles.Top Or AnchorStyles.Left
                Else
                    ' With only Left set, these labels keep their relative vertical position as
                    ' the form is resized instead of sticking to the top.
                    DirectCast(o, Label).Anchor = AnchorStyles.Left
                End If
            ElseIf sCtrl.IndexOf("textbox", System.StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(o, TextBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
            ElseIf sCtrl.IndexOf("button", System.StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                DirectCast(o, Button).Anchor = AnchorStyles.Top Or AnchorStyles.Left
            ElseIf sCtrl.IndexOf("combobox", System.StringComparison.InvariantCultureIgnoreCase) <> -1 Then
                If DirectCast(o, ComboBox).Name.ToLower <> "pbmcombobox" Then
                    DirectCast(o, ComboBox).Anchor = AnchorStyles.Left Or AnchorStyles.Right
                Else
                    DirectCast(o, ComboBox).Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If
            End If
        Next

        Me.dgvVendedores.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
        Me.lblTopLine.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblLeftLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        Me.lblRightLine.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.lblMiddleLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblBottomLine.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.F9Button.Anchor = AnchorStyles.Bottom
        Me.F12Button.Anchor = AnchorStyles.Bottom

    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            ' The Enabled check also guards the KeyDown path, which calls this handler directly
            ' even while the button is disabled.
            If Me.F9Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                Dim iConf As DialogResult = vbYes

                ' For example, if a code cell was typed into after loading, the snapshots differ
                ' and the question defaults to No.
                If _sGuardaDados <> MontaDadosString() Then
                    iConf = MessageBox.Show(Me, "Os Dados Alterados Serão Ignorados !" & Chr(13) & "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                End If

                If iConf = DialogResult.Yes Then
                    _bClose = True
                    Me.Close()
                Else
                    Me.F9Button.Enabled = True
                    Me.F12Button.Enabled = True
                End If

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True

        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' Stays False when nothing changed, so Finally re-enables the buttons at once; when True,
        ' GravarDados returns at its first Await and its own Finally re-enables them after the
        ' write.
        Dim bGravando As Boolean = False
        Try

            If Me.F12Button.Enabled Then
                Me.F9Button.Enabled = False
                Me.F12Button.Enabled = False
                ' Building the snapshot first also replaces empty FP cells with "", which
                ' GravarDados needs before it calls ToString on them.
                Dim sDados As String = MontaDadosString()
                If _sGuardaDados <> sDados Then
                    bGravando = True
                    GravarDados(sDados)
                End If
            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If Not bGravando Then
                Me.F9Button.Enabled = True
                Me.F12Button.Enabled = True
            End If

        End Try
    End Sub

    Private Sub CarregaDados()
        Dim lPBM As New FormConfigPBM.CadastrarDadosPBM()
        lPBM.ListarVendedores(_dtDados, Me, "dsc_usuario_sistema")
    End Sub

    Private Sub DesenharTela(dtUsers As DataTable)

        ' Both collections are cleared and AllowUserToAddRows is off, so iQtdeExistente below is
        ' always 0 and one row is added per user (5 users give indices 0 to 4).
        dgvVendedores.Columns.Clear()
        dgvVendedores.Rows.Clear()
        dgvVendedores.RowHeadersVisible = False
        dgvVendedores.AllowUserToAddRows = False
        dgvVendedores.Columns.Add("COD_USUARIO_SISTEMA", "Cod.")
        dgvVendedores.Columns.Add("DSC_USUARIO_SISTEMA", "Nome")
        dgvVendedores.Columns.Add("COD_USUARIO_FP", "Codigo FP")
        dgvVendedores.Columns.Add("SEN_USUARIO_FP", "Senha FP")

        With dgvVendedores.Columns("COD_USUARIO_SISTEMA")
            .ReadOnly = True
            .Width = 30
        End With

        With dgvVendedores.Columns("DSC_USUARIO_SISTEMA")
            .ReadOnly = True
            .Width = 100
        End With

        dgvVendedores.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        dgvVendedores.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgvVendedores.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        If Not dtUsers Is Nothing Then

            Dim iQtdeExistente As Integer
            Dim sId As String = ""

            iQtdeExistente = dgvVendedores.Rows.Count
            For i As Integer = 0 To dtUsers.Rows.Count - 1 - iQtdeExistente
                dgvVendedores.Rows.Add()
            Next

            For i As Integer = 0 To dtUsers.Rows.Count - 1
                sId = dtUsers.Rows(i)("COD_USUARIO_SISTEMA").ToString.Trim
                dgvVendedores.Rows(i).Cells("COD_USUARIO_SISTEMA").Value = sId
                dgvVendedores.Rows(i).Cells("DSC_USUARIO_SISTEMA").Value = dtUsers.Rows(i)("DSC_USUARIO_SISTEMA").ToString()
                ' Stored values are looked up under keys built from the user code, for example
                ' "Usuario FP 12" and "Senha FP 12", which are the same keys GravarDados deletes
                ' and writes.
                RetornaInf(CfgPbmPublic._dtDados, _sDsPBM, "Usuario FP " & sId, dgvVendedores.Rows(i).Cells("COD_USUARIO_FP").Value, 1, "")
                RetornaInf(CfgPbmPublic._dtDados, _sDsPBM, "Senha FP " & sId, dgvVendedores.Rows(i).Cells("SEN_USUARIO_FP").Value, 1, "")
            Next

        End If

        ' Taken after loading, so data that has only been loaded does not count as changed.
        _sGuardaDados = MontaDadosString()

    End Sub

    Private Sub FormPBMFPVendedores_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not _bClose Then
            e.Cancel = True
        End If
    End Sub

    Private Sub FormPBMFPVendedores_Load(sender As Object, e As EventArgs) Handles Me.Load
        _bClose = False
        CarregaDados()
        DesenharTela(_dtDados)
    End Sub

    Private Function MontaDadosString() As String

        Dim sRet As String = ""

        ' Null code or password cells are replaced with "" in the grid itself, so this function
        ' changes the grid as well as reading it.
        For Each dgvRow As DataGridViewRow In dgvVendedores.Rows
            dgvRow.Cells("COD_USUARIO_FP").Value = If(dgvRow.Cells("COD_USUARIO_FP").Value, "")
            dgvRow.Cells("SEN_USUARIO_FP").Value = If(dgvRow.Cells("SEN_USUARIO_FP").Value, "")
            ' Each row adds four trimmed fields, each followed by a tab; for example, user 7 "ANA"
            ' with no FP data gives "7", tab, "ANA", then three more tabs.
            sRet = sRet & dgvRow.Cells("COD_USUARIO_SISTEMA").Value.ToString.Trim() & Chr(9) & _
                   dgvRow.Cells("DSC_USUARIO_SISTEMA").Value.ToString.Trim() & Chr(9) & _
                   dgvRow.Cells("COD_USUARIO_FP").Value.ToString.Trim() & Chr(9) & _
                   dgvRow.Cells("SEN_USUARIO_FP").Value.ToString.Trim() & Chr(9)
        Next

        Return sRet

    End Function

    ''' <summary>
    ''' KeyPreview, set in the constructor, lets the form see F9 (key value 120) and F12 (123)
    ''' before the focused control does.
    ''' </summary>
    Private Sub FormPBMFPVendedores_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case 120 'F9
                F9Button_Click(sender, New EventArgs())
                Exit Sub
            Case 123 'F12
                F12Button_Click(sender, New EventArgs())
                Exit Sub
        End Select
    End Sub

    Private Async Sub GravarDados(ByVal sDados As String)
        Dim iCont As Integer = 0
        Dim sCod As String
        Dim sNome As String
        Dim sMsg As New clsMensagem
        sMsg.Mensagem("Aguarde ! Gravando Dados", 500, Nothing)
        Try

            ' Cell values are copied on the UI thread so that the background task reads only this
            ' list and never touches the grid.
            Dim lLinhas As New List(Of String())
            For Each dgvLin As DataGridViewRow In Me.dgvVendedores.Rows
                lLinhas.Add(New String() {dgvLin.Cells("COD_USUARIO_SISTEMA").Value.ToString.Trim, _
                                          dgvLin.Cells("DSC_USUARIO_SISTEMA").Value.ToString.Trim, _
                                          dgvLin.Cells("COD_USUARIO_FP").Value.ToString.Trim, _
                                          dgvLin.Cells("SEN_USUARIO_FP").Value.ToString.Trim})
            Next

            Await Task.Run(Sub()
                               For Each aLin As String() In lLinhas
                                   ' The counter rises twice per user, so the first user's
                                   ' deletions get 1 and 2 and the second user's get 3 and 4.
                                   iCont = iCont + 1
                                   sCod = aLin(0)
                                   sNome = aLin(1)
                                   sMsg.Display("Usuário " & sCod + " - " + sNome)
                                   DeletarInfFPVendedores(iCont, "FARMACIA POPULAR", "Usuario FP " & sCod)
                                   iCont = iCont + 1
                                   DeletarInfFPVendedores(iCont, "FARMACIA POPULAR", "Senha FP " & sCod)
                                   ' Both keys are always deleted first and rewritten only when
                                   ' code and password are both filled, so clearing either one
                                   ' removes both stored entries.
                                   If Not aLin(2) = String.Empty AndAlso _
                                       Not aLin(3) = String.Empty Then

                                       ProPublicas.Configuracao(Me, _sDsPBM, "Usuario FP " & sCod, aLin(2), ProPublicas.ConfiguracaoEnum.ChaveSimples, "", ProPublicas.sCodLoja, Auxiliar.TipoConexao.Servidor, "W")
                                       ProPublicas.Configuracao(Me, _sDsPBM, "Senha FP " & sCod, aLin(3), ProPublicas.ConfiguracaoEnum.ChaveSimples, "", ProPublicas.sCodLoja, Auxiliar.TipoConexao.Servidor, "W")
                                   End If
                               Next
                           End Sub)

            ' Reached only if the whole loop finished, so a failed save leaves the old snapshot
            ' and F9 still warns about unsaved data.
            _sGuardaDados = sDados

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GravarDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            sMsg.ReleaseWindow()
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
        End Try


    End Sub

End Class
