' Modal dialog that captures a card pre-authorization: the operator enters a seller, a card or CPF
' number, an authorization number and a date/time. Load connects through VerDadosInicial, and the
' seller check later reuses the connection of _oComando, so the load must succeed first. F12
' (button or key) runs the checks in the order seller, card, date and returns DialogResult.OK only
' if all pass. F9 closes without a result. Minimize and close are overridden at the Win32 level.
Imports System.Data.SqlClient
Imports Auxiliares.Publicas
Imports Auxiliares.Data
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Conexao.Permissao
Imports Auxiliares.Auxiliar

Public Class FormFuncionalCardWSCapturaPreAutorizacao
    Inherits System.Windows.Forms.Form
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Its Connection is passed to VerDadosInicial on load and reused by ValidaVendedor.
    ''' </summary>
    Private _oComando As New GenericCommand()
    Private _strDados As New Server()
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' KeyPreview lets the form's KeyDown handler see Enter, F9 and F12 before the focused
        ' control, including in boxes it does not list.
        Me.KeyPreview = True
        Me.ControlBox = True
        Me.ShowIcon = False
        Me.MinimizeBox = True
        Me.MaximizeBox = True
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        TextBoxCartao.MaxLength = 17
        PictureBoxPBM.Anchor = AnchorStyles.Top
        LabelVendedor.Anchor = AnchorStyles.Left
        VendedorTextBox.Anchor = AnchorStyles.Right
        LabelCartao.Anchor = AnchorStyles.Left
        TextBoxCartao.Anchor = AnchorStyles.Right
        LabelAutorizacao.Anchor = AnchorStyles.Left
        AutorizacaoMaskedTextBox.Anchor = AnchorStyles.Right
        LabelDataHoraPV.Anchor = AnchorStyles.Left
        MaskedTextBoxDataHoraPV.Anchor = AnchorStyles.Right
        LabelVendedor.Anchor = AnchorStyles.Left
        F9Button.Anchor = AnchorStyles.Bottom
        F12Button.Anchor = AnchorStyles.Bottom
        ' Using the designer size as the minimum means the form can grow but never shrink below
        ' its layout.
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' &H112 is WM_SYSCOMMAND and &HF020 is SC_MINIMIZE. A minimize request calls
            ' objAUX.MostrarDesktop and returns without reaching the base handler, so the default
            ' minimize never runs.
            Case &H112
                Select Case m.WParam.ToInt32
                    Case &HF020
                        objAUX.MostrarDesktop()
                        Exit Sub
                End Select
        End Select
        MyBase.WndProc(m)
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim baseParams As CreateParams = MyBase.CreateParams
            ' &H200 is the CS_NOCLOSE class style, which disables the window menu's Close item and
            ' the title-bar close button.
            baseParams.ClassStyle = baseParams.ClassStyle Or &H200
            Return baseParams
        End Get
    End Property
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click

        Try
            ' Both buttons are disabled before closing. They are re-enabled only if Close throws.
            F9Button.Enabled = False
            F12Button.Enabled = False
            Me.Close()
        Catch ex As Exception
            F9Button.Enabled = True
            F12Button.Enabled = True
            MessageBox.Show(Me, "F9Button_Click - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim sData As String
        ' Each Exit Sub inside this Try still passes through Finally, so the buttons come back
        ' after a rejected check as well as after success.
        Try
            F9Button.Enabled = False
            F12Button.Enabled = False

            If VendedorTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe um Vendedor.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VendedorTextBox.Select()
                Exit Sub
            Else
                If Not ValidaVendedor() Then
                    VendedorTextBox.Select()
                    VendedorTextBox.SelectAll()
                    Exit Sub
                End If
            End If

            ' The trimmed text must be at least 11 characters. Together with the KeyPress digit
            ' filter and MaxLength 17, a 10-digit entry is rejected and 11 to 17 digits pass.
            If TextBoxCartao.Text.Trim = String.Empty OrElse TextBoxCartao.Text.Trim.Length < 11 Then
                MessageBox.Show(Me, "Cartão/CPF Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TextBoxCartao.Select()
                Exit Sub
            End If

            sData = MaskedTextBoxDataHoraPV.Text
            ' With the mask separators stripped, an untouched mask leaves only spaces, so it fails
            ' here before ValidaData is tried.
            If sData.Replace("/", "").Replace(":", "").Trim = String.Empty OrElse Not ValidaData(sData) Then
                MessageBox.Show(Me, "Data/Hora Inválida", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                MaskedTextBoxDataHoraPV.Select()
                Exit Sub
            End If
            ' ValidaData rewrote sData by reference, so this writes back the normalized dd/MM/yyyy
            ' HH:mm:ss text that the caller reads after OK.
            MaskedTextBoxDataHoraPV.Text = sData

            ' For a form shown with ShowDialog, setting DialogResult closes it and returns OK.
            ' This line is reached only after all three checks pass.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            MessageBox.Show(Me, "F12Button_Click - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            F9Button.Enabled = True
            F12Button.Enabled = True
        End Try

    End Sub
    Private Sub FormFuncionalCardWSCapturaPreAutorizacao_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    
        Try
            Dim _Conexao As Boolean
            _Conexao = Almevik.ProPublicas.VerDadosInicial(Nothing, _strDados, _oComando.Connection, False, False, sCodLoja, False, False, False, TipoConexao.SomenteBanco, False)
            If Not _Conexao Then
                MessageBox.Show(Me, "Não foi Possível Conectar a Base Local", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Reuses the F9 path so a failed connection closes the dialog with no result.
                F9Button_Click(sender, e)
                Exit Sub
            End If


        Catch ex As Exception
            MessageBox.Show(Me, "FormFuncionalCardWSCapturaPreAutorizacao_Load - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Parses the text under the culture set by CultureChange("A"c). On success it replaces the
    ''' caller's string with the dd/MM/yyyy HH:mm:ss form. On failure it returns False and leaves
    ''' the string as it was.
    ''' </summary>
    Private Function ValidaData(ByRef sData As String) As Boolean
        Try
            objDATA.CultureChange("A"c)
            sData = Format(Convert.ToDateTime(sData), "dd/MM/yyyy HH:mm:ss").ToString
            ValidaData = True
        Catch ex As Exception
            ValidaData = False
        End Try
        ' This call sits after the Try, so the "V"c culture is restored whether parsing succeeded
        ' or failed.
        objDATA.CultureChange("V"c)
    End Function
    ''' <summary>
    ''' Returns True only when Autoriza_Modulo_Funcao returns True for code 560 and the trimmed
    ''' seller text at store sCodLoja. It shows its own warning, so callers only move the focus
    ''' back.
    ''' </summary>
    Private Function ValidaVendedor() As Boolean
        ValidaVendedor = False
        Try
            ' Any exception leaves the result False and is reported in an error message.
            If Not Autoriza_Modulo_Funcao(560, VendedorTextBox.Text.Trim(), sCodLoja, _oComando.Connection, False, "", False) Then 'Funcao Peermitir pedidos de cartao
                MessageBox.Show(Me, "Usuário Informado não é um Vendedor Válido", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If
            ValidaVendedor = True
        Catch ex As Exception
            MessageBox.Show(Me, "ValidaVendedor - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Shared by the authorization and card boxes. Any character that is neither a digit nor a
    ''' control character such as Backspace is swallowed.
    ''' </summary>
    Private Sub AutorizacaoMaskedTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AutorizacaoMaskedTextBox.KeyPress, TextBoxCartao.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "AutorizacaoTextBox_KeyPress" & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormFuncionalCardWSCapturaPreAutorizacao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, _
                                                                                                                                                AutorizacaoMaskedTextBox.KeyDown, _
                                                                                                                                                VendedorTextBox.KeyDown, _
                                                                                                                                                MaskedTextBoxDataHoraPV.KeyDown
        Dim c As Control
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    e.Handled = True
                    ' Enter is acted on only when the form's preview raised the event. Handled was
                    ' set above, so the focused control's own KeyDown does not also receive it.
                    If sender.GetType Is GetType(FormFuncionalCardWSCapturaPreAutorizacao) Then
                        c = DirectCast(sender, Form).ActiveControl
                        e.SuppressKeyPress = True

                        ' From the date field, Enter goes to F12Button so that a second Enter
                        ' confirms. Elsewhere, focus moves to the next tab stop and wraps around
                        ' at the end.
                        If c Is MaskedTextBoxDataHoraPV Then
                            F12Button.Select()
                        Else
                            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        End If
                    End If
                Case Keys.F9
                    If F9Button.Enabled Then
                        F9Button_Click(sender, New System.EventArgs)
                    End If
                Case Keys.F12
                    ' Marking the key handled in the form's preview stops the same F12 press from
                    ' also reaching the control's KeyDown, so the checks run once per press.
                    e.Handled = True
                    e.SuppressKeyPress = True
                    If F12Button.Enabled Then
                        F12Button_Click(sender, New System.EventArgs)
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, "FormFuncionalCardWSCapturaPreAutorizacao_KeyDown - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' An empty seller is left for the F12 check. A non-empty one is checked as soon as focus
    ''' leaves the box.
    ''' </summary>
    Private Sub VendedorTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles VendedorTextBox.Validated
        Try
            If String.IsNullOrEmpty(VendedorTextBox.Text.Trim) Then
                Exit Sub
            Else
                If Not ValidaVendedor() Then
                    ' Validated fires while focus is still moving to the next control. BeginInvoke
                    ' queues the Select to run after that move finishes, so the focus really
                    ' returns to the seller box.
                    BeginInvoke(New MethodInvoker(AddressOf VendedorTextBox.Select))
                    VendedorTextBox.SelectAll()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "VendedorTextBox_Validated - " & vbCr & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
