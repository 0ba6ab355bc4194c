''' <summary>
''' Holds the payment data gathered while closing a sale: PBM, TEF and term codes with their totals,
''' the closing stage, and separate payment lists for ECF, NFC-e, SAT and NF-e. None of the lists is
''' created here, so each stays Nothing until assigned.
''' </summary>
Public Class clsFormasPagamentoCFCFe
    Public sCodPBMCFe As String, sCodPBMECF As String, sDescricaoPBM As String, sCodigoTEF As String, sDescricaoTEF As String, sCodigoPrazo As String, sDescricaoPrazo As String
    Public dValorReembolso As Decimal, dTotalReembolso As Decimal, dTotalTEF As Decimal, dTotalPrazo As Decimal
    Public StatusEncerramento As enumEncerramentoCupom
    Public Fiscal As List(Of PagamentoGeral)
    Public ECF As List(Of ImpressoraFiscal.Fiscal.Pagamento)
    Public NFCe As List(Of ImpressoraFiscal.Nfce.PagamentoNFCe)
    Public SAT As List(Of ClassSAT.SAT.PagamentoSat)
    Public NFe As List(Of ClassNota.Nota.FormaPagamentoNFe)

    ''' <summary>
    ''' Stages of closing a receipt in declared order, from Totalizando at 0 to Encerrado at 5.
    ''' </summary>
    Public Enum enumEncerramentoCupom
        Totalizando
        Totalizado
        Pagando
        Pago
        Encerrando
        Encerrado
    End Enum

    Public Class PagamentoGeral

        ''' <summary>
        ''' The amount exists both as the text sVlrPgto and as dValor below. This class does not
        ''' keep the two in step.
        ''' </summary>
        Public sAdmC As String, sPagamento As String, iCdFPSis As Integer, sCodigo As String, sDescricao As String, sCodigoCFe As String, sTpPgto As String, sVlrPgto As String, sCNPJ As String, sBandeira As String, sBandeiraNFe As String
        Public sAutorizacao As String, sTipoIntegracao As String
        Public dValor As Decimal

    End Class
End Class
