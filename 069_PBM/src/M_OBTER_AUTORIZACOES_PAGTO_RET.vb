' Models the OBTER_AUTORIZACOES_PAGTO_RET reply: STATUS and MSG, then an AUTORIZACOES wrapper of
' AUTORIZACAO items.
Imports System.Xml.Serialization

Public Class M_OBTER_AUTORIZACOES_PAGTO_RET
	<XmlRoot("OBTER_AUTORIZACOES_PAGTO_RET")>
	Public Class clsAUTORIZACOES_PAGTO
		<XmlElement("STATUS")>
		Public Property STATUS As String 
		<XmlElement("MSG")>
		Public Property MSG As String

		''' <summary>
		''' If the AUTORIZACOES element is absent this stays Nothing, since nothing initializes it.
		''' </summary>
		<XmlArray("AUTORIZACOES")>
		<XmlArrayItem("AUTORIZACAO")>
		Public Property AUTORIZACOES As AUTORIZACAO()
	End Class

	''' <summary>
	''' VALOR stays a raw string, so callers do any parsing.
	''' </summary>
	Public Class AUTORIZACAO
		Public Property AUTOR_NUM As String
		Public Property VALOR	As String
	End Class

End Class
