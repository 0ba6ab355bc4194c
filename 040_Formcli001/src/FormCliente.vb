''' <summary>
''' Small client form that is closed with either of two buttons, which can also be triggered by F9
''' and F12. The public flag bSair is set to True only by F9, so it shows whether that button closed
''' the form. Typed letters are uppercased, focus starts on the name field, and a one-shot timer
''' passes the window handle to WinTop000 once.
''' </summary>
Public Class FormCliente
    Public bSair As Boolean = False

    Private Sub FormCliente_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    ' The key handler calls the click handlers directly, so keys and buttons share
                    ' the same Enabled guard.
                    Call F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCliente_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Replacing KeyChar uppercases the letter before the focused control receives it, so
            ' "a" is entered as "A".
            If Char.IsLetter(e.KeyChar) Then : e.KeyChar = Char.ToUpper(e.KeyChar) : End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCliente_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormCliente_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            NomeTextBox.Focus() : NomeTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCliente_Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' The button is disabled while it works, which keeps a repeated F9 from starting a
            ' second close.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                bSair = True
                Me.Close()
                ' The button is turned back on after Close, so it is usable if the close does not
                ' take the form away.
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                Me.Close()
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12Button.Enabled = True
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The timer turns itself off first, so the call runs only once. If it throws, the timer is
        ' turned back on and the next tick tries again.
        Timer1.Enabled = False
        Try
            Auxiliares.Publicas.objAUX.WinTop000(Me.Handle.ToInt32)
        Catch ex As Exception
            Timer1.Enabled = True
        End Try
    End Sub
End Class
