' Holds one financial title record as public fields: identifiers and dates kept as strings,
' amounts as Decimal and installment counters as Integer. The only logic is the setter that
' normalizes the observation text.
Namespace DTO
Public Class TITULOFINANCEIRO

    Public NRO_TITULO_FINANCEIRO As String
    Public COD_RELACIONADO As String
    Public COD_LOJA As String
    ''' <summary>
    ''' All dates here are plain strings, and nothing in this class parses or checks their format.
    ''' </summary>
    Public DTA_TITULO_FINANCEIRO As String
    Public DTA_VENCIMENTO As String
    Public DTA_PAGAMENTO As String
    Public STS_TITULO_FINANCEIRO As String
    Public COD_CAIXA As String
    ''' <summary>
    ''' Backing field for DSC_OBSERVACAO, so it holds either Nothing or already-normalized text.
    ''' </summary>
    Private m_DSC_OBSERVACAO As String
    Public VLR_PAGAMENTO As Decimal
    Public VLR_DESCONTO As Decimal
    Public COD_PLANO_CONTAS As String
    Public NRO_TITULO_GERADO As String
    Public VLR_TITULO As Decimal
    Public VLR_JUROS As Decimal
    Public VLR_ACRESCIMO As Decimal
    Public VLR_ENCARGOS As Decimal
    Public COD_ESTADO_TITULO As String
    Public NRO_TITULO_BANCARIO As String
    Public NRO_PEDIDO As String
    Public VLR_PEDIDO As Decimal
    Public FLG_DATA_FIXA As String
    Public DTA_PAGAMENTO_ANTERIOR As String
    Public DTA_EMISSAO As String
    Public NRO_CGCPF As String
    Public COD_BANCO As String
    Public NRO_DOCUMENTO_PAGO As String
    Public NRO_PARCELA As Integer
    Public NRO_PARCELA_ATUAL As Integer
    Public NRO_PERIODO As Integer
    Public FLG_CTA As String
    Public FLG_SERVICO As String
    Public COD_SALDO As String
    Public COD_BAIXA As String
    Public NRO_PAGAMENTO As String
    Public DTA_HRA_MOVIMENTACAO As String
    Public IDE_SEQFIS As Integer

#Region "Pafecf"

    Public FLG_TITULO_FINANCEIRO As String
    Public NRO_AGENCIA As String
    Public NRO_CHEQUE As String
    Public NRO_CONTA As String
    Public NRO_AUTORIZACAO As String
    Public NRO_PRACA As String
    Public COD_TIPO_DOCUMENTO As String
    Public NRO_DOCUMENTO As String
    Public DDD_TELEFONE As String
    Public NRO_TELEFONE As String
    Public DSC_CARTAO As String
    Public NRO_CONTROLE As String
    Public COD_MOTIVO_ESTORNO As String
    Public FLG_PAGAMENTO As String
    Public FLG_CARTAO As String

    Public Property DSC_OBSERVACAO As String
        Get
            Return Me.m_DSC_OBSERVACAO
        End Get
        Set(value As String)
            ' Nothing is stored unchanged, so readers of DSC_OBSERVACAO must handle Nothing.
            If value IsNot Nothing Then
                value = value.Trim.ToUpper
                value = value.Replace("'", "")
                ' PadRight(110) makes the string at least 100 characters long, so Substring never
                ' throws. Longer text is cut to 100 characters, and the padding is trimmed back
                ' off. For example, " d'agua " becomes "D'AGUA", then "DAGUA", and is stored as
                ' "DAGUA".
                value = value.PadRight(110).Substring(0, 100).Trim()
            End If

            Me.m_DSC_OBSERVACAO = value
        End Set
    End Property


#End Region

End Class
End Namespace
