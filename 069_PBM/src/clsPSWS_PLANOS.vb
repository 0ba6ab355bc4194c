''' <summary>
''' Empty class with no members, holding no data or behaviour.
''' </summary>
Public Class clsPSWS_PLANOS

End Class
