''' <summary>
''' The holder of a set of data files that frmEnviar.VerificaNota declares and leaves empty; no member
''' of it is called.
''' </summary>
Public Class DataBaseConteiner
End Class
