''' <summary>
''' The auxiliary data object that the customer status report (FormRelatAtivo) declares; it uses none of its members.
''' </summary>
Public Class dbAux
End Class
