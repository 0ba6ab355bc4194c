''' <summary>
''' Property-only classes with no behaviour that hold sale-related request and response data. Each
''' outer class groups a Rootobject with the nested Acesso or Produto types it uses. Those nested
''' types are declared again inside each outer class, so same-named types such as
''' clsFECHAR_VENDA.Acesso and clsCANCELAR_VENDA.Acesso are distinct and cannot be assigned to one
''' another without copying each property. Value-type properties default to 0 or False, and
''' reference-type properties, lists included, default to Nothing until a caller sets them.
''' </summary>
Public Class clsCONFIRMAR_VENDA
    Public Class Rootobject
        Public Property acesso As Acesso
        Public Property cpf As String
        Public Property cartao As String
        ''' <summary>
        ''' The date and time is kept as a plain String, and no format is checked or enforced here.
        ''' </summary>
        Public Property data_hora_local As String
        Public Property autorizacao As Integer
        Public Property terminal As String
        Public Property documento As String
        Public Property tipodocumento As Integer
    End Class
    Public Class Acesso
        Public Property usuario As String
    End Class

End Class
Public Class clsFECHAR_VENDA
    Public Class Rootobject
        Public Property acesso As Acesso
        Public Property cpf As String
        Public Property cartao As String
        Public Property data_hora_local As String
        Public Property autorizacao As Integer
    End Class
    Public Class Acesso
        Public Property usuario As String
    End Class

End Class
Public Class clsAUTORIZAR_VENDA
    Public Class Rootobject
        Public Property acesso As Acesso
        Public Property cpf As String
        Public Property cpf_operador As String
        Public Property cartao As String
        Public Property data_hora_local As String
        Public Property autorizacao As Integer
        Public Property sem_desconto As Boolean
        ''' <summary>
        ''' The list starts as Nothing, so a caller must create it before adding items.
        ''' </summary>
        Public Property produtos As List(Of Produto)
    End Class
    Public Class Acesso
        Public Property usuario As String
    End Class

    ''' <summary>
    ''' No price is calculated here: preco_liquido, valor_desconto and perc_desconto hold whatever
    ''' values are assigned, and nothing keeps them consistent with preco_bruto.
    ''' </summary>
    Public Class Produto
        Public Property ean As String
        Public Property codigo_interno As String
        Public Property descricao As String
        Public Property quantidade As Integer
        Public Property preco_bruto As Decimal
        Public Property perc_desconto As Decimal
        Public Property valor_desconto As Decimal
        Public Property preco_liquido As Decimal
    End Class
End Class
Public Class clsFECHAR_VENDA_RET
    Public Class Rootobject
        Public Property status As Integer
        Public Property msg As String
        ''' <summary>
        ''' Left as Nothing when unset, so code that reads it should check for Nothing before
        ''' iterating.
        ''' </summary>
        Public Property cupom As List(Of String)
        Public Property nomecliente As String
    End Class

End Class
Public Class clsBUSCAR_CLIENTE
    Public Class Rootobject
        ''' <summary>
        ''' An unset tipo reads as 0 because the property is an Integer.
        ''' </summary>
        Public Property chave As String
        Public Property tipo As Integer
    End Class
End Class
Public Class clsCANCELAR_PRODUTOS
    Public Class Rootobject
        Public Property acesso As Acesso
        Public Property autorizacao As Integer
        Public Property cpf_operador As String
        Public Property data_hora_local As String
        Public Property produtos As List(Of Produto)
    End Class
    Public Class Acesso
        Public Property usuario As String
    End Class

    Public Class Produto
        Public Property ean As String
        Public Property codigo_interno As String
        ''' <summary>
        ''' The count field here is quantidade_cancelada, not quantidade, so this Produto is not
        ''' shaped like the clsAUTORIZAR_VENDA one.
        ''' </summary>
        Public Property quantidade_cancelada As Integer
        Public Property preco_liquido As Decimal
    End Class

End Class
Public Class clsAUTORIZAR_VENDA_RET
    Public Class Rootobject
        Public Property status As Integer
        Public Property msg As String
        Public Property nomecliente As String
        Public Property cpf As String
        Public Property cartao As String
        ''' <summary>
        ''' In this return class autorizacao is a String, while every request class here declares it
        ''' as Integer, so passing it back needs an explicit conversion.
        ''' </summary>
        Public Property autorizacao As String
        Public Property produtos As List(Of Produto)
    End Class

    Public Class Produto
        ''' <summary>
        ''' Each item carries its own status and msg, separate from the status and msg on
        ''' Rootobject.
        ''' </summary>
        Public Property status As Integer
        Public Property msg As String
        Public Property ean As String
        Public Property codigo_interno As String
        Public Property descricao As String
        Public Property quantidade As Integer
        Public Property preco_bruto As Decimal
        Public Property perc_desconto As Decimal
        Public Property valor_desconto As Decimal
        Public Property preco_liquido As Decimal
    End Class

End Class
Public Class clsCANCELAR_VENDA
    Public Class Rootobject
        Public Property acesso As Acesso
        Public Property cpf_operador As String
        Public Property autorizacao As Integer
        Public Property data_hora_local As String
    End Class
    Public Class Acesso
        Public Property usuario As String
    End Class

End Class
