Public Class FormCliente
    ''' <summary>Written in FormCliente.040.vb, which opens part 040's screen; the keys call it here too.</summary>
    Partial Private Sub ClienteButton_Click(sender As Object, e As EventArgs)
    End Sub

    Public _bTotal As Boolean

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormCadastro_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            IniciarTelaPadrao(Me, _lstButtons)
            Tela(False, Me)
            ClienteButtonRedim.Select()
            VersaoLabel.Text = String.Empty
            VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormCliente_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Label5Redim is the right-hand border and is anchored right, so its Left follows the
        ' form's width.
        FormResize(_lstButtons, Label5Redim.Left, 10, 10)
    End Sub

    Private Sub FormCadastro_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' KeyPreview is on, so these keys reach the form even when a button has focus. 67 is
            ' Keys.C (customer register) and 120 is Keys.F9 (close).
            Select Case e.KeyValue
                Case 67
                    ClienteButton_Click(sender, New EventArgs)
                Case 120
                    F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCadastro_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
