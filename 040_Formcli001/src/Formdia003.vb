' Asks for a number of days and, on Enter, stores it in dias of one Formimprime shared by every
' Formdia003, then closes. Once shown, a timer calls WinTop000 with the window handle once,
' re-arming if that throws.
Imports Auxiliares

Public Class Formdia003

    Private objAux As New Auxiliar
    Private Shared dtimprime As New Formimprime()

    Private Sub DiaTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles DiaTextBox.KeyDown

        Select Case e.KeyValue
            Case Keys.Enter
                ' Val reads only the leading number, so "12abc" gives 12 and an empty box gives 0.
                dtimprime.dias = Val(DiaTextBox.Text)
                Me.Close()
        End Select

    End Sub

    Private Sub Formdia003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DiaTextBox.Focus()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Try
            Timer1.Enabled = False
            objAux.WinTop000(Me.Handle)
        Catch ex As Exception
            Timer1.Enabled = True
        End Try
    End Sub

    Private Sub Formdia003_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Timer1.Enabled = True
    End Sub
End Class
