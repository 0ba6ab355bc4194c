' Models the VALIDAR_FORMASPAGTO_PARAM request for XmlSerializer: a CREDENCIADO element with
' CODACESSO and SENHA, plus an EMPRES_ID text element.
Imports System.Xml.Serialization

Public Class M_VALIDAR_FORMASPAGTO
	<XmlRoot("VALIDAR_FORMASPAGTO_PARAM")>
	Public Class VALIDAR_FORMASPAGTO
		<XmlElement("CREDENCIADO")>
		Public Credenciado As CREDENCIADO

		<XmlElement("EMPRES_ID")>
		Public Property EMPRES_ID As String

	End Class

	Public Class CREDENCIADO
		<XmlElement("CODACESSO")>
		Public Property CodigoAcesso As String
		<XmlElement("SENHA")>
		Public Property SenhaAcesso As String
	End Class
End Class
