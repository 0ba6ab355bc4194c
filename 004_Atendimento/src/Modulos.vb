''' <summary>
''' Module numbers of TB_MODULOS_IXROVEL under the names the sale screen gives them: the
''' attendance module (560) that its close releases, and the authorization to change an item
''' another salesperson entered (570, "ALTERA PRODUTO VENDEDOR").
''' </summary>
Public Class Form_MenuPrincipal
    Public Enum TelaPedido
        EncerraTela = 560
    End Enum
End Class

Public Enum ModuloVal
    ModMovimentação = 570
End Enum
