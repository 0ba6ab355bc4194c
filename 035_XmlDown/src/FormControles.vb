Class FormControles
    ''' <summary>
    ''' Alterando a cor do controle para azul
    ''' ou branco, baseado no bEnter
    ''' </summary>
    Public Shared Sub AlterarCorControl(ByVal sender As Object, ByVal bEnter As Boolean)
        ' Sender must be a Control, or DirectCast throws.
        If bEnter Then
            ' Text color is updated only when the background differs from the target color.
            If DirectCast(sender, Control).BackColor <> Color.CornflowerBlue Then
                DirectCast(sender, Control).BackColor = Color.CornflowerBlue
                DirectCast(sender, Control).ForeColor = Color.White
            End If
        Else
            If DirectCast(sender, Control).BackColor <> Color.White Then
                DirectCast(sender, Control).BackColor = Color.White
                DirectCast(sender, Control).ForeColor = Color.Black
            End If
        End If
    End Sub
End Class
