Namespace My

    ''' <summary>The program's start: it opens the SPED test screen, which connects on loading.</summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.spedhomol.FormSpedHomol
        End Sub
    End Class
End Namespace
