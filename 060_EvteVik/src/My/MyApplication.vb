Namespace My

    ''' <summary>The program's start: the back-office menu, which reads its own command line.</summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.EvteVik.FormEvteVik
        End Sub
    End Class
End Namespace
