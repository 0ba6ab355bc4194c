' Models the OBTER_PAGAMENTOS_RET reply: STATUS and MSG, then a PAGAMENTOS wrapper of PAGAMENTO
' items.
Imports System.Xml.Serialization

Public Class M_OBTER_PAGAMENTOS_RET
	<XmlRoot("OBTER_PAGAMENTOS_RET")>
	Public Class clsOBTER_PAGAMENTOS
		<XmlElement("STATUS")>
		Public Property STATUS As String 
		<XmlElement("MSG")>
		Public Property MSG As String

		<XmlArray("PAGAMENTOS")>
		<XmlArrayItem("PAGAMENTO")>
		Public Property PAGAMENTOS As PAGAMENTO()
	End Class

	''' <summary>
	''' Each untagged property binds to a child element of its own name; dates, amounts, percentages
	''' and SO_CONFIRMADAS all stay unparsed strings that callers must convert.
	''' </summary>
	Public Class PAGAMENTO
		Public Property CRED_ID As String
		Public Property PAGAMENTO_CRED_ID	As String
		Public Property DATA_PGTO	As String
		Public Property VALOR_TOTAL	As String
		Public Property PER_COMISSAO	As String
		Public Property VALOR_COMISSAO	As String
		Public Property VALOR_PAGO	As String
		Public Property TAXAS_FIXAS	As String
		Public Property TAXAS_VARIAVEIS	As String
		Public Property SO_CONFIRMADAS	As String
	End Class

End Class
