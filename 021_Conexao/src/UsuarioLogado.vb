''' <summary>
''' Holds five public fields with no logic; callers set and read them directly.
''' </summary>
Public Class UsuarioLogado
    Public Codigo As String
    Public Nome As String
    Public Senha As String
    Public DataLogIn As Date
    Public TimeOut As Integer
End Class
