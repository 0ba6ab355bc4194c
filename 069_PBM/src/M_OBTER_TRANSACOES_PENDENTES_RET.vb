' Models the OBTER_TRANSACOES_PENDENTES_RET reply: STATUS and MSG, then a TRANSACOES wrapper of
' TRANSACAO items.
Imports System.Xml.Serialization

Public Class M_OBTER_TRANSACOES_PENDENTES_RET
	<XmlRoot("OBTER_TRANSACOES_PENDENTES_RET")>
	Public Class clsOBTER_TRANSACOES_PENDENTES
		<XmlElement("STATUS")>
		Public Property STATUS As String 
		<XmlElement("MSG")>
		Public Property MSG As String

		<XmlArray("TRANSACOES")>
		<XmlArrayItem("TRANSACAO")>
		Public Property TRANSACOES As TRANSACAO()
	End Class

	''' <summary>
	''' Each property binds to a same-named child element; DATAHORA is kept as raw text rather than
	''' a date.
	''' </summary>
	Public Class TRANSACAO
		Public Property TRANSID As String
		Public Property DATAHORA	As String
		Public Property CARTAO	As String
		Public Property CPF	As String
		Public Property NOMECONVENIADO	As String
		Public Property OPERADOR	As String
	End Class

End Class
