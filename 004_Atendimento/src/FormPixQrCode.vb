' Confirmation dialog that closes by setting DialogResult. The F9 button, Escape or F9 give
' Cancel. The F12 button, Enter or F12 ask whether payment succeeded and give OK only on Yes. A No
' answer leaves the form open. Keys call the button handlers, so both paths behave the same.
Imports System.Windows.Forms
Imports System.Drawing

Public Class FormPixQrCode
    Public Sub New()
        InitializeComponent()
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.KeyPreview = True
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "QrCode"
        ' Read after InitializeComponent, so the designer size becomes the floor: the window can
        ' grow but not shrink.
        Me.MinimumSize = New Size(Me.Width, Me.Height)
        Me.ShowInTaskbar = False
    End Sub
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            ' Class style bit ORed into the base parameters; it must be set here because it takes
            ' effect when the window handle is created.
            Dim c As Integer = &H200
            Dim cp = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or c
            Return cp
        End Get
    End Property
    Private Sub FormPixQrCode_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' With Ctrl, Shift or Alt held, the keystroke is ignored.
            If Control.ModifierKeys = 0 Then
                Select Case e.KeyValue
                    Case Keys.Escape, Keys.F9
                        Call F9Button_Click(sender, New EventArgs)
                    Case Keys.Enter, Keys.F12
                        Call F12Button_Click(sender, New EventArgs)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPixQrCode_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' Button2 makes No the default, so a stray Enter on this prompt does not confirm payment.
        If MessageBox.Show(Me, "Pagamento Efetuado com Sucesso ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Me.DialogResult = DialogResult.OK
        Else
            Exit Sub
        End If
    End Sub
End Class
