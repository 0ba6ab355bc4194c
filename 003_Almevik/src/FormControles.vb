''' <summary>
''' Highlights a control as focus enters or leaves it: entering paints the background
''' CornflowerBlue, leaving paints it white, and the text turns white or black only if the control
''' is enabled. Nothing changes when the background already has the target colour, and a sender that
''' is not a Control makes the cast throw.
''' </summary>
Friend Class FormControles

    Public Shared Sub AlterarCorControl(ByVal sender As Object, ByVal bEnter As Boolean)

        If bEnter Then
            If CType(sender, Control).BackColor <> Color.CornflowerBlue Then
                CType(sender, Control).BackColor = Color.CornflowerBlue
                If CType(sender, Control).Enabled Then
                    CType(sender, Control).ForeColor = Color.White
                End If
            End If
        Else
            If CType(sender, Control).BackColor <> Color.White Then
                CType(sender, Control).BackColor = Color.White
                If CType(sender, Control).Enabled Then
                    CType(sender, Control).ForeColor = Color.Black
                End If
            End If
        End If

    End Sub
End Class
