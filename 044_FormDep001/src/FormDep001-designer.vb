Partial Class FormDep001
    Inherits System.Windows.Forms.Form

End Class
