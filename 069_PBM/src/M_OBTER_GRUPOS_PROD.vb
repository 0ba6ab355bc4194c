' Models the OBTER_GRUPOS_PROD_PARAM request, whose only content is a CREDENCIADO element holding
' the CODACESSO and SENHA credentials.
Imports System.Xml.Serialization

Public Class M_OBTER_GRUPOS_PROD
	<XmlRoot("OBTER_GRUPOS_PROD_PARAM")>
	Public Class OBTER_GRUPOS_PROD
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
