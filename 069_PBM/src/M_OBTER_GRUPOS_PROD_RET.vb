' Models the OBTER_GRUPOS_PROD_RET reply: STATUS and MSG, then a GRUPOS wrapper whose GRUPO items
' each give a GRUPO_PROD_ID and DESCRICAO.
Imports System.Xml.Serialization

Public Class M_OBTER_GRUPOS_PROD_RET
	<XmlRoot("OBTER_GRUPOS_PROD_RET")>
	Public Class clsOBTER_GRUPOS_PROD
		<XmlElement("STATUS")>
		Public Property STATUS As String 
		<XmlElement("MSG")>
		Public Property MSG As String

		<XmlArray("GRUPOS")>
		<XmlArrayItem("GRUPO")>
		Public Property GRUPOS As GRUPO ()
	End Class

	Public Class GRUPO
		Public Property GRUPO_PROD_ID As String
		Public Property DESCRICAO	As String
	End Class

End Class
