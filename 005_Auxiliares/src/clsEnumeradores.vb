' Enum of recipient IE indicator codes, each labelled by a DescriptionAttribute that the enum
' helpers use as display text.
Imports System.ComponentModel

Public Class clsEnumeradores

    Public Enum enumindIEDest As Integer
        <Description("Contribuinte ICMS (Informar IE)")> NFeContribuinteICMS = 1
        <Description("Contribuinte ISENTO")> NFeContribuinteISENTO = 2
        <Description("Não Contribuinte")> NFeNaoContribuinteISENTO = 9
        ''' <summary>
        ''' With a pad, BindWithEnum adds a "code - " prefix only to values above -9, so -99 shows
        ''' as an empty item.
        ''' </summary>
        <Description("")> NaoInformado = -99
    End Enum

End Class
