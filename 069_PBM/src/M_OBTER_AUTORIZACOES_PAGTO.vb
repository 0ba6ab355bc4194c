' Models the OBTER_AUTORIZACOES_PAGTO_PARAM request for XmlSerializer: a CREDENCIADO element with
' CODACESSO and SENHA, then a PAGAMENTO_CRED_ID text element.
Imports System.Xml.Serialization

Public Class M_OBTER_AUTORIZACOES_PAGTO
	<XmlRoot("OBTER_AUTORIZACOES_PAGTO_PARAM")>
	Public Class OBTER_AUTORIZACOES_PAGTO
		<XmlElement("CREDENCIADO")>
		Public Credenciado As CREDENCIADO
		<XmlElement("PAGAMENTO_CRED_ID")>
		Public PAGAMENTO_CRED_ID As String
	End Class

	Public Class CREDENCIADO
		<XmlElement("CODACESSO")>
		Public Property CodigoAcesso As String
		<XmlElement("SENHA")>
		Public Property SenhaAcesso As String
	End Class
End Class
