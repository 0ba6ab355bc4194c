' Models the OBTER_PAGAMENTOS_PARAM request, which carries only a CREDENCIADO element with
' CODACESSO and SENHA credentials for XmlSerializer.
Imports System.Xml.Serialization

Public Class M_OBTER_PAGAMENTOS
	<XmlRoot("OBTER_PAGAMENTOS_PARAM")>
	Public Class OBTER_PAGAMENTOS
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
