''' <summary>The stores' chains whose suppliers' files the price communication reads in their own way.</summary>
Public Class Cliente
    ''' <summary>Its suppliers' promotion files give the discount as a percentage (times 1000), not a price.</summary>
    Public Const Renvotra As String = "RENVOTRA"
End Class
