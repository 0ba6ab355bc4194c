''' <summary>
''' Request confirming a sale: the accessing user, CPF and card, local date-time, authorization
''' number, terminal, and a document with its numeric type.
''' </summary>
Public Class clsPSWS_CONFIRMAR_VENDA

    Class Rootobject
        Public Property acesso As Acesso
        Public Property cpf As String
        Public Property cartao As String
        ''' <summary>
        ''' The date-time is a plain string, so its format is set by whoever fills it.
        ''' </summary>
        Public Property data_hora_local As String
        Public Property autorizacao As Integer
        Public Property terminal As String
        Public Property documento As String
        Public Property tipodocumento As Integer
    End Class

    Class Acesso
        Public Property usuario As String
    End Class

End Class
