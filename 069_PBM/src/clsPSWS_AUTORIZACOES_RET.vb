''' <summary>
''' Holds the reply to an authorization request: a Rootobject with status, error and exception
''' fields, a code and message, the authorization number and beneficiary, plus a list of per-item
''' Iten results (quantities requested and authorized, prices, amount the beneficiary pays) and a
''' list of Mensagen texts.
''' </summary>
Public Class clsPSWS_AUTORIZACOES_RET
    Class Rootobject
        Public Property codigo As String
        Public Property mensagem As String
        Public Property status As Integer
        ''' <summary>
        ''' Brackets let the keyword Error serve as a property name.
        ''' </summary>
        Public Property [error] As String
        Public Property exception As String
        Public Property message As String
        Public Property codigoAutorizacao As Integer
        Public Property beneficiario As String
        ''' <summary>
        ''' Here mensagens is a list of Mensagen, each wrapping one text.
        ''' </summary>
        Public Property mensagens As System.Collections.Generic.List(Of Mensagen)
        Public Property itens As System.Collections.Generic.List(Of Iten)
    End Class

    Class Iten
        Public Property medico As String
        Public Property ean As Long
        Public Property qtdeSolicitada As Integer
        Public Property qtdeAutorizada As Integer
        Public Property situacao As String
        Public Property descricao As String
        Public Property mensagem As String
        Public Property pmc As Decimal
        Public Property precoVenda As Decimal
        Public Property valorAPagarBeneficiario As Decimal
    End Class

    Class Mensagen
        Public Property mensagem As String
    End Class

End Class
