''' <summary>
''' Reply to an authorization lookup, shaped like the authorization reply: status, error and
''' exception fields, beneficiary, code, authorization number, a message and a list of Iten results
''' with quantities, prices and the beneficiary's share.
''' </summary>
Public Class clsPSWS_CONSULTA_AUTORIZACOES_RET

    Class Rootobject
        Public Property status As Integer
        ''' <summary>
        ''' Brackets let the keyword Error serve as a property name.
        ''' </summary>
        Public Property [error] As String
        Public Property exception As String
        Public Property message As String
        Public Property beneficiario As String
        Public Property codigo As String
        Public Property codigoAutorizacao As Integer
        Public Property itens As System.Collections.Generic.List(Of Iten)
        Public Property mensagem As String
        ''' <summary>
        ''' Unlike the authorization reply, mensagens here is one Mensagen object rather than a
        ''' list.
        ''' </summary>
        Public Property mensagens As Mensagen
    End Class

    Class Iten
        Public Property descricao As String
        Public Property ean As Long
        Public Property medico As String
        Public Property mensagem As String
        Public Property pmc As Decimal
        Public Property precoVenda As Decimal
        Public Property qtdeAutorizada As Integer
        Public Property qtdeSolicitada As Integer
        Public Property situacao As String
        Public Property valorAPagarBeneficiario As Decimal
    End Class

    Class Mensagen
        Public Property mensagem As String
    End Class
End Class
