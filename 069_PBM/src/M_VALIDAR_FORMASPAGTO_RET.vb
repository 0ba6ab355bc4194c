' Models the VALIDAR_FORMASPAGTO_RET reply: STATUS and MSG, then repeated FORMAPAGTO entries, each
' with CODIGO, DESCRICAO and a PARCELAS list of VENCIMENTO and PERCENTUAL items.
Imports System.Xml.Serialization

Public Class M_VALIDAR_FORMASPAGTO_RET
	<XmlRoot("VALIDAR_FORMASPAGTO_RET")>
	Public Class clsVALIDAR_FORMASPAGTO_RET

		Public Sub New ()

			' Starting with an empty list means a reply without FORMAPAGTO elements yields an
			' empty list, not Nothing.
			_FORMAPAGTO = New List(Of tFORMAPAGTO)()
			_FORMAPAGTO = New List(Of tFORMAPAGTO)()
		End Sub
		<XmlElement("STATUS")>
		Public Property STATUS As String 
		<XmlElement("MSG")>
		Public Property MSG As String

		''' <summary>
		''' XmlElement on a list puts FORMAPAGTO items directly under the root, with no wrapper
		''' element.
		''' </summary>
		<XmlElement("FORMAPAGTO", Form := System.Xml.Schema.XmlSchemaForm.Unqualified)>
		Public Property FORMAPAGTO As List(Of tFORMAPAGTO)
	End Class

	Public Class tFORMAPAGTO

		Public Sub New ()

			_PARCELAS = New List(Of tPARCELA)()
		End Sub
		Public Property CODIGO As String
		Public Property DESCRICAO	As String

		''' <summary>
		''' An unnamed XmlArray uses PARCELAS as its wrapper; IsNullable False omits Nothing items.
		''' </summary>
		<XmlArray(Form := System.Xml.Schema.XmlSchemaForm.Unqualified)>
		<XmlArrayItem("PARCELA", Form := System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable := False)>
		Public Property PARCELAS As List(Of tPARCELA)
	End Class

	Public Class tPARCELA
		Public Property VENCIMENTO As String
		Public Property PERCENTUAL	As String
	End Class

End Class
