Namespace My

    ''' <summary>The program's start: it opens the export screen, which reads its own command line.</summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ExGerarPrecoTC.FormGerarPreco
        End Sub
    End Class
End Namespace
