' Lets the user identify a customer either by a web search, whose results are shown in a picker
' dialog, or by building one directly from a number read as a CPF or a card number; on success the
' form closes with OK and leaves the choice in _oBeneficiario. The F12, F9 and F5 keys and their
' buttons route to confirm, cancel and open the registration page, and Habilitar locks the
' controls while a step runs. The form also intercepts the system minimize and restore commands to
' hide and bring back the application's other forms, keeping their earlier taskbar flag and window
' state in lstForms between the two calls.
Imports System.Runtime.InteropServices
Imports Auxiliares.Publicas
Public Class FormPSBuscarCliente
#Region " Fechar\Abrir e Restaurar todas as telas "
    Const SC_CLOSE As Integer = &HF060
    Const SC_MAXIMIZE As Integer = &HF030
    Const SC_MINIMIZE As Integer = &HF020
    Const SC_RESTORE As Integer = &HF120
    Const WM_SYSCOMMAND As Integer = &H112

    ''' <summary>
    ''' Filled by MinimizarTodaAplicacao and read by RestaurarTodaAplicacao; it is never cleared
    ''' after a restore.
    ''' </summary>
    Private lstForms As List(Of FormsCriados)
    ''' <summary>
    ''' Snapshot of one form's taskbar flag and window state taken before it is hidden, so that
    ''' exact state can be put back.
    ''' </summary>
    Public Class FormsCriados
        Public Property oForm As Form
        Public Property ShowInTaskbar As Boolean
        Public Property WindowState As FormWindowState

        Public Sub New(_oForm As Form, _ShowInTaskbar As Boolean, _WindowState As FormWindowState)
            Me.oForm = _oForm
            Me.ShowInTaskbar = _ShowInTaskbar
            Me.WindowState = _WindowState
        End Sub
    End Class
#End Region

#Region " Declaração Variáveis "

    Public _oAguarde As FormAguarde
    ''' <summary>
    ''' Set only by Beneficiario; it stays Nothing unless a customer was chosen or built, and
    ''' callers read it after an OK result.
    ''' </summary>
    Public _oBeneficiario As clsPSWS_BUSCAR_CLIENTE_RET.Cliente
    'Botões
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F9Button.Click
        If F9Button.Enabled Then
            Habilitar(False)
            ' Assigning DialogResult closes the form when it is shown modally.
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click
        If F12Button.Enabled Then
            Habilitar(False)
            Try
                If Beneficiario() Then
                    Me.DialogResult = DialogResult.OK
                End If
            Catch ex As Exception
                MessageBox.Show("F12Button_Click" & vbCr & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Controls are re-enabled on every path except success, including an exception or
                ' a closed picker, so the user can edit the text and retry.
                If Me.DialogResult <> DialogResult.OK Then
                    Habilitar(True)
                    TextBoxBeneficiario.Focus()
                    TextBoxBeneficiario.SelectAll()
                End If
            End Try
        End If
    End Sub

    Private Sub llblCadastrarCliente_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblCadastrarCliente.LinkClicked
        If llblCadastrarCliente.Enabled Then
            CadastrarCliente()
        End If
    End Sub

#End Region

#Region ""
    'Beneficiário
    Private Function Beneficiario() As Boolean
        Dim strMsgErro As String = ""
        Beneficiario = False
        ' Cleared first so a failed or cancelled lookup never leaves a customer from an earlier
        ' attempt.
        _oBeneficiario = Nothing
        If Not String.IsNullOrEmpty(TextBoxBeneficiario.Text.Trim) Then
            Dim oBeneficiario As clsPSWS_BUSCAR_CLIENTE_RET.Rootobject = Nothing
            Try
                If Not objAUX.TestNumero(TextBoxBeneficiario.Text.Trim) Then 'se for o codigo do cartao não testar o cpf (eh numérico)
                    ' The form is hidden during the remote call and the picker, and it is shown
                    ' again in Finally only when no customer resulted.
                    Me.Hide()
                    oBeneficiario = clsElloMais.JSONBuscarCliente(_oAguarde, TextBoxBeneficiario.Text.Trim.ToUpper, 1, strMsgErro)
                    If oBeneficiario IsNot Nothing Then
                        If oBeneficiario.clientes IsNot Nothing AndAlso oBeneficiario.clientes.Count > 0 Then
                            Dim x As New FormBuscarClienteExibir With {._oCLIENTES = oBeneficiario.clientes}
                            If x.ShowDialog(Me) = DialogResult.OK Then
                                ' The customer is picked by position: the dialog's combo lists clientes in order.
                                _oBeneficiario = oBeneficiario.clientes(x.ComboBoxConveniado.SelectedIndex)
                                Beneficiario = True
                            Else
                                oBeneficiario = Nothing
                            End If
                        Else
                            strMsgErro = "Nenhum Beneficiário Localizado !"
                            oBeneficiario = Nothing
                        End If
                    End If
                Else
                    ' Numeric input skips the web call and yields one customer that has only the
                    ' CPF or the card number filled.
                    oBeneficiario = New clsPSWS_BUSCAR_CLIENTE_RET.Rootobject
                    oBeneficiario.clientes = New List(Of clsPSWS_BUSCAR_CLIENTE_RET.Cliente)
                    oBeneficiario.clientes.Add(New clsPSWS_BUSCAR_CLIENTE_RET.Cliente)
                    ' Text of at least 11 characters that passes ValidCGCPF is stored as a CPF;
                    ' anything shorter or invalid, such as an 8-digit value, is stored as a card
                    ' number.
                    If TextBoxBeneficiario.Text.Trim.Length >= 11 AndAlso objAUX.ValidCGCPF(TextBoxBeneficiario.Text.Trim) Then
                        oBeneficiario.clientes(0).numero_cartao = ""
                        oBeneficiario.clientes(0).cpf = TextBoxBeneficiario.Text.Trim
                    Else
                        oBeneficiario.clientes(0).numero_cartao = TextBoxBeneficiario.Text.Trim
                        oBeneficiario.clientes(0).cpf = ""
                    End If
                    _oBeneficiario = oBeneficiario.clientes(0)
                    Beneficiario = True
                End If
                ' The final result depends only on whether a customer was assigned, which
                ' overrides the earlier assignments.
                Beneficiario = (_oBeneficiario IsNot Nothing)
            Catch ex As Exception
                oBeneficiario = Nothing
                Throw
            Finally
                ' On success the form stays hidden, because the OK result closes it.
                If oBeneficiario Is Nothing Then Me.Show()
                Me.Refresh()
                Application.DoEvents()
                ' A pending error is shown only after the form is visible again, so the message
                ' has a visible owner.
                If Not String.IsNullOrEmpty(strMsgErro) Then clsElloMais.DisplayMsgPBM(Me, strMsgErro, "")
            End Try
        End If
    End Function

    Private Sub CadastrarCliente()
        Habilitar(False)
        Try
            Dim strURL As String = clsElloMais._strWSCfg.sURL & "cadastrar_cliente" & "/" & clsElloMais._strWSCfg.sToken
            ' The logged line replaces the token with asterisks, while the URL that is opened
            ' carries the real token.
            ClassPBM.CriaLog("   LINK CADASTRO >> " & clsElloMais._strWSCfg.sURL & "cadastrar_cliente" & "/" & "****", "Y", clsElloMais._sTerminal, "B")
            ' Opens the registration URL with the system's default handler; the controls are
            ' re-enabled right after, without waiting for it.
            Process.Start(strURL)
        Catch ex As Exception
            MessageBox.Show("Erro CADASTRARCLIENTE" & vbCr & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Habilitar(True)
        End Try
    End Sub
#End Region

#Region " Habilitar " 
    Private Sub Habilitar(ByVal bHabilita As Boolean)
        llblCadastrarCliente.Enabled = bHabilita
        TextBoxBeneficiario.Enabled = bHabilita
        F12Button.Enabled = bHabilita
        F9Button.Enabled = bHabilita
    End Sub
#End Region

#Region " Fechar\Abrir e Restaurar todas as telas "
    ''' <summary>
    ''' When forms are already recorded, they are only minimized and taken off the taskbar;
    ''' otherwise every other visible form that has a minimize box is recorded and then hidden.
    ''' </summary>
    Private Sub MinimizarTodaAplicacao()
        If lstForms IsNot Nothing AndAlso lstForms.Count > 0 Then
            For Each _Form As FormsCriados In lstForms
                _Form.oForm.WindowState = FormWindowState.Minimized
                _Form.oForm.ShowInTaskbar = False
            Next
        Else
            Dim colForms As FormCollection = Application.OpenForms
            If lstForms Is Nothing Then lstForms = New List(Of FormsCriados)
            lstForms.Clear()
            For x As Integer = colForms.Count - 1 To 0 Step -1
                ' The form's own name is compared case-insensitively so it is never recorded or
                ' hidden.
                If colForms(x).Name.ToLower <> Me.Name.ToLower AndAlso colForms(x).Visible AndAlso colForms(x).MinimizeBox Then
                    lstForms.Add(New FormsCriados(colForms(x), colForms(x).ShowInTaskbar, colForms(x).WindowState))
                    colForms(x).Hide()
                    colForms(x).ShowInTaskbar = False
                End If
            Next
        End If
    End Sub

    Private Sub RestaurarTodaAplicacao()
        If lstForms IsNot Nothing AndAlso lstForms.Count > 0 Then
            ' Each form gets back the taskbar flag and window state recorded for it before it is
            ' shown.
            For x As Integer = lstForms.Count - 1 To 0 Step -1
                lstForms(x).oForm.ShowInTaskbar = lstForms(x).ShowInTaskbar
                lstForms(x).oForm.WindowState = lstForms(x).WindowState
                lstForms(x).oForm.Show()
                lstForms(x).oForm.Refresh()
            Next
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim bExecutaDefault As Boolean = True
        If m.Msg = WM_SYSCOMMAND Then
            ' Default processing runs first so this form minimizes before the others are hidden;
            ' bExecutaDefault prevents a second base call.
            If m.WParam.ToInt32 = SC_MINIMIZE Then
                bExecutaDefault = False
                MyBase.WndProc(m)
                MinimizarTodaAplicacao()
            ElseIf m.WParam.ToInt32 = SC_RESTORE Then
                ' The other forms are restored before the default restore of this form.
                RestaurarTodaAplicacao()
            End If
        End If
        If bExecutaDefault Then MyBase.WndProc(m)
    End Sub
#End Region

    Private Sub FormPSBuscarCliente_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' KeyPreview lets the form see function keys before the focused control does.
        Me.KeyPreview = True
        Me.DialogResult = Windows.Forms.DialogResult.None
    End Sub
#Region " Teclas "
    Private Sub FormPSBuscarCliente_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Only unmodified keys count, and each handler checks the button's Enabled flag, so the
        ' keys do nothing while the controls are disabled; passing Nothing as the event args is
        ' harmless because the handlers never read them.
        If e.Modifiers = Keys.None Then
            Select Case e.KeyCode
                Case Keys.F5
                    llblCadastrarCliente_LinkClicked(sender, Nothing)
                Case Keys.F9
                    F9Button_Click(sender, Nothing)
                Case Keys.F12
                    F12Button_Click(sender, Nothing)
            End Select
        End If
    End Sub
#End Region
End Class
