''' <summary>
''' Plain field holder: all four strings start as Nothing.
''' </summary>
Public Class DadosIBGE

    Public xUF As String
    Public cUF As String
    Public xMun As String
    Public cMun As String

End Class
