''' <summary>
''' Closes the form when F9 is clicked or pressed; the key handler calls the click handler, and both
''' ignore any exception.
''' </summary>
Public Class FormObs
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            Me.Close()
            Exit Sub

        Catch ex As Exception

        End Try

    End Sub

    Private Sub FormObs_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            Select Case e.KeyValue

                Case 120 ' F9

                    ' A fresh EventArgs stands in for the click's arguments, which the click
                    ' handler never reads.
                    Call F9Button_Click(sender, New System.EventArgs)


            End Select

        Catch ex As Exception

        End Try

    End Sub
End Class
