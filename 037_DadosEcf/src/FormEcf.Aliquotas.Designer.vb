Partial Class FormEcf
    Inherits System.Windows.Forms.Form

    Private WithEvents Cod3TextBox As TextBox
    Private WithEvents Cod2TextBox As TextBox
    Private WithEvents Cod1TextBox As TextBox
    Private WithEvents Aliq1TextBox As TextBox
    Private WithEvents Vlr1TextBox As TextBox
    Private WithEvents Vlr2TextBox As TextBox
    Private WithEvents Aliq2TextBox As TextBox
    Private WithEvents Vlr3TextBox As TextBox
    Private WithEvents Aliq3TextBox As TextBox
    Private WithEvents Vlr4TextBox As TextBox
    Private WithEvents Aliq4TextBox As TextBox
    Private WithEvents Vlr5TextBox As TextBox
    Private WithEvents Aliq5TextBox As TextBox
    Private WithEvents Vlr6TextBox As TextBox
    Private WithEvents Aliq6TextBox As TextBox
    Private WithEvents Vlr12TextBox As TextBox
    Private WithEvents Aliq12TextBox As TextBox
    Private WithEvents Vlr11TextBox As TextBox
    Private WithEvents Aliq11TextBox As TextBox
    Private WithEvents Vlr10TextBox As TextBox
    Private WithEvents Aliq10TextBox As TextBox
    Private WithEvents Vlr9TextBox As TextBox
    Private WithEvents Aliq9TextBox As TextBox
    Private WithEvents Vlr8TextBox As TextBox
    Private WithEvents Aliq8TextBox As TextBox
    Private WithEvents Vlr7TextBox As TextBox
    Private WithEvents Aliq7TextBox As TextBox
    Private WithEvents Cod7TextBox As TextBox
    Private WithEvents Cod8TextBox As TextBox
    Private WithEvents Cod9TextBox As TextBox

End Class
