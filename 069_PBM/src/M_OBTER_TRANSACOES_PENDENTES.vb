' Models the OBTER_TRANSACOES_PENDENTES_PARAM request, which holds just a CREDENCIADO element with
' CODACESSO and SENHA, serialized through XmlSerializer attributes.
Imports System.Xml.Serialization

Public Class M_OBTER_TRANSACOES_PENDENTES
	<XmlRoot("OBTER_TRANSACOES_PENDENTES_PARAM")>
	Public Class OBTER_TRANSACOES_PENDENTES
		<XmlElement("CREDENCIADO")>
		Public Credenciado As CREDENCIADO

	End Class

	Public Class CREDENCIADO
		<XmlElement("CODACESSO")>
		Public Property CodigoAcesso As String
		<XmlElement("SENHA")>
		Public Property SenhaAcesso As String
	End Class
End Class
