''' <summary>
''' Holds a public list of nested per-record objects, each with a string serial and date, Decimal
''' amounts and two message lists; with no methods, callers fill and read the fields directly.
''' </summary>
Public Class CriticaSintegra

    ''' <summary>
    ''' Not initialized here, so it stays Nothing until a caller assigns a list.
    ''' </summary>
    Public ECFs As List(Of CSECFs)

    Public Class CSECFs
        Public NroSerie As String
        ''' <summary>
        ''' Kept as a String, so no date parsing or checking happens in this class.
        ''' </summary>
        Public Data As String
        ''' <summary>
        ''' Decimal fields start at zero, and nothing here computes the totals from the other
        ''' amounts.
        ''' </summary>
        Public R60M As Decimal
        Public R60ADesc As Decimal
        Public R60ACanc As Decimal
        Public R60A17 As Decimal
        Public R60A25 As Decimal
        Public R60A12 As Decimal
        Public R60AF As Decimal
        Public R60AI As Decimal
        Public R60D17 As Decimal
        Public R60D25 As Decimal
        Public R60D12 As Decimal
        Public R60DF As Decimal
        Public R60DI As Decimal
        Public R60I17 As Decimal
        Public R60I25 As Decimal
        Public R60I12 As Decimal
        Public R60IF As Decimal
        Public R60II As Decimal
        Public Liquido As Decimal
        Public TotalA As Decimal
        Public TotalD As Decimal
        Public TotalI As Decimal
        ''' <summary>
        ''' Both message lists start as Nothing and must be created before Add is called.
        ''' </summary>
        Public Mensagem As List(Of String)
        Public MensagemDadosECF As List(Of String)

    End Class

End Class
