' Models the LISTAR_EMPRESAS_RET reply for XmlSerializer: STATUS and MSG text, then an EMPRESAS
' wrapper of EMPRESA items holding id, names and CNPJ as strings.
Imports System.Xml.Serialization

Public Class M_LISTAR_EMPRESAS_RET
	<XmlRoot("LISTAR_EMPRESAS_RET")>
	Public Class clsLISTAR_EMPRESAS_RET
		<XmlElement("STATUS")>
		Public Property STATUS As String 
		<XmlElement("MSG")>
		Public Property MSG As String

		<XmlArray("EMPRESAS")>
		<XmlArrayItem("EMPRESA")>
		Public Property EMPRESAS As EMPRESA()
	End Class

	Public Class EMPRESA
		Public Property EMPRES_ID As String
		Public Property NOME	As String
		Public Property FANTASIA	As String
		Public Property CNPJ	As String
	End Class

End Class
