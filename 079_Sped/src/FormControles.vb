''' <summary>
''' Recolors a control as focus changes: entering paints it CornflowerBlue with white text, leaving
''' restores white with black text, and colors are assigned only when the back color differs.
''' </summary>
Friend Class FormControles

    Public Shared Sub AlterarCorControl(ByVal sender As Object, ByVal bEnter As Boolean)
        If bEnter Then
            If CType(sender, Control).BackColor <> Color.CornflowerBlue Then
                CType(sender, Control).BackColor = Color.CornflowerBlue
                CType(sender, Control).ForeColor = Color.White
            End If
        Else
            If CType(sender, Control).BackColor <> Color.White Then
                CType(sender, Control).BackColor = Color.White
                CType(sender, Control).ForeColor = Color.Black
            End If
        End If
    End Sub

End Class
