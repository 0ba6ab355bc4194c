Namespace Global.ClassArquivos

    ''' <summary>
    ''' The invoices of one period, as FormArquivoCSV reads them from the export file and from the
    ''' database: NF-e (any model but 65) and NFC-e (model 65) apart.
    ''' </summary>
    Public Class DadosArquivo
        Public oNFes As List(Of NFes)
        Public oNFCes As List(Of NFes)
    End Class

    ''' <summary>
    ''' One invoice of the reconciliation. Situacao: "N" not matched yet, "L" base invoice found in
    ''' the file, "A"/"C"/"X" file invoice authorized, cancelled or otherwise by its SEFAZ code.
    ''' </summary>
    Public Class NFes
        Public Chave As String
        Public CNPJCPFConsumidor As String
        Public COO As Long
        Public DataHora As Date
        Public Modelo As String
        Public Serie As Integer
        Public Valor As Decimal
        Public KValorVenda As Decimal
        Public SefazCodigo As String
        Public SefazMensagem As String
        Public Situacao As String
    End Class

End Namespace
