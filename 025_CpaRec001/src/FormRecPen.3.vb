Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

End Class
