Namespace My

    ''' <summary>The program's start: the synchroniser's window, which reads its own command line ("F" at the closing).</summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ObdaLin.FormSol001
        End Sub
    End Class
End Namespace
