''' <summary>
''' Dialog that shows the message and the list of names placed in sMsg and arrDscLojas before it
''' loads, and can only be closed through F9 or F12, by button or key. Each exit sets bsair so
''' FormClosing lets the close through, and leaves bResult False for F9 or True for F12 for the
''' caller to read afterwards.
''' </summary>
Public Class FormInfo

    Public sMsg As String = String.Empty
    Public arrDscLojas As New ArrayList
    Public bResult As Boolean = False
    Private bsair As Boolean
    Private oAux As New Auxiliares.Auxiliar

    Private Sub FormInfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Any close not started by F9 or F12, such as the window's close box, is cancelled
            ' because bsair is still False.
            If bsair = False Then
                e.Cancel = True
            Else
                'siga...deixa fechar a mensagem
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormInfo_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    ' Keys call the button handlers so keyboard and mouse exits set the same
                    ' flags.
                    F9Button_Click(sender, New System.EventArgs())
                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs())
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormInfo_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Reset on load so closing stays blocked and the result defaults to False until a
            ' button is chosen.
            bsair = False
            bResult = False
            MsgLabel.Text = sMsg
            For i = 0 To arrDscLojas.Count - 1
                ' Each entry is trimmed; an empty list leaves the box empty.
                LojasListBox.Items.Add(Trim(arrDscLojas.Item(i).ToString))
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try
            ' bsair must be True before Close, otherwise FormClosing cancels the close.
            bsair = True
            bResult = False
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            bsair = True
            bResult = True
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormInfo_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Timer1.Enabled = True
    End Sub
End Class
