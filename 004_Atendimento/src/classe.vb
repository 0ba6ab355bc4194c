''' <summary>
''' Plain field containers. FaturaCrediario holds totals, counts, day values and a list of
''' FaturasCrediario entries, each with a date string, a number and a value. Both offer shallow
''' clones.
''' </summary>
Public Class FaturaCrediario : Implements ICloneable
    Public CodigoDestinatario As String
    Public NomeDestinatario As String

    Public ValorTituloTotal As Decimal

    Public DataReferencia As String
    Public QuantidadeParcelas As Integer
    Public PrazoInicialDias As Integer
    Public IntervaloDias As Integer

    Public ListaFaturas As List(Of FaturasCrediario)

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone is shallow, so the copy shares the same ListaFaturas list, and changes
        ' through either object affect both.
        Return CType(Me.MemberwiseClone, FaturaCrediario)
    End Function

End Class
Public Class FaturasCrediario : Implements ICloneable
    Public sDtaVenc As String
    Public iParcela As Integer
    Public dValor As Decimal

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy fully separates this type, since its only fields are a string and value
        ' types.
        Return CType(Me.MemberwiseClone, FaturasCrediario)
    End Function

End Class
