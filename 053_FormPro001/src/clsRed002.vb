''' <summary>
''' Declares an empty public class with no members or behaviour.
''' </summary>
Public Class clsRed002

End Class
