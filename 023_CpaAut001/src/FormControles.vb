''' <summary>
''' Gives a control a focus highlight: with bEnter true it gets a CornflowerBlue background,
''' otherwise White; the text colour, White or Black, changes only when the control is enabled and
''' the background actually changed.
''' </summary>
Friend Class FormControles

    Public Shared Sub AlterarCorControl(ByVal sender As Object, bEnter As Boolean)

        If bEnter Then
            If CType(sender, Control).BackColor <> Color.CornflowerBlue Then
                CType(sender, Control).BackColor = Color.CornflowerBlue
                If CType(sender, Control).Enabled Then CType(sender, Control).ForeColor = Color.White
            End If

        Else
            If CType(sender, Control).BackColor <> Color.White Then
                CType(sender, Control).BackColor = Color.White
                If CType(sender, Control).Enabled Then CType(sender, Control).ForeColor = Color.Black
            End If
        End If

    End Sub

End Class
