''' <summary>
''' Empty class with no members of its own.
''' </summary>
Public Class dtAvalInv

End Class
