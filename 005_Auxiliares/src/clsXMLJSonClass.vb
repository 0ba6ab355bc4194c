Imports System.Web.Script.Serialization

''' <summary>
''' Turns the program's classes into JSON text and back, through the framework's
''' JavaScriptSerializer, as the JSON helpers beside it do.
''' </summary>
Public Class clsXMLJSonClass

    ''' <summary>oObjeto as JSON text: public properties and fields by their own names.</summary>
    Public Function GerarClassToJSON(Of T)(ByVal oObjeto As T) As String
        Return New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}.Serialize(oObjeto)
    End Function

    ''' <summary>oObjeto as JSON text; with bSemNulos the members that hold Nothing are left out.</summary>
    Public Function GerarClassToJSON(Of T)(ByVal oObjeto As T, ByVal bSemNulos As Boolean) As String
        Dim oSerializador As New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}
        If Not bSemNulos Then Return oSerializador.Serialize(oObjeto)
        Return oSerializador.Serialize(SemNulos(oSerializador.DeserializeObject(oSerializador.Serialize(oObjeto))))
    End Function

    Private Shared Function SemNulos(ByVal oValor As Object) As Object
        Dim oMembros = TryCast(oValor, IDictionary(Of String, Object))
        If oMembros IsNot Nothing Then Return oMembros.Where(Function(p) p.Value IsNot Nothing).ToDictionary(Function(p) p.Key, Function(p) SemNulos(p.Value))
        Dim aLista = TryCast(oValor, Object())
        If aLista IsNot Nothing Then Return aLista.Select(AddressOf SemNulos).ToArray()
        Return oValor
    End Function

    ''' <summary>The JSON text read into a new T; text that is no JSON throws.</summary>
    Public Function GerarJSonToClass(Of T)(ByVal sJSON As String) As T
        Return New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}.Deserialize(Of T)(sJSON)
    End Function

    ''' <summary>The XML text read into a new T through XmlSerializer; text that does not fit T throws.</summary>
    Public Function GerarXMLToClass01(Of T)(ByVal sXML As String) As T
        Using oLeitor As New IO.StringReader(sXML)
            Return CType(New Xml.Serialization.XmlSerializer(GetType(T)).Deserialize(oLeitor), T)
        End Using
    End Function

    ''' <summary>
    ''' The first element named sTag in the XML file, as text (the NF-e inside an nfeProc file);
    ''' "" when the file holds none.
    ''' </summary>
    Public Function GetTAGFileXMLToString(ByVal sArquivo As String, ByVal sTag As String) As String
        Dim oDoc As New Xml.XmlDocument()
        oDoc.Load(sArquivo)
        Dim oNos As Xml.XmlNodeList = oDoc.GetElementsByTagName(sTag)
        Return If(oNos.Count > 0, oNos(0).OuterXml, "")
    End Function

    ''' <summary>oObjeto as XML text through XmlSerializer, with no declaration (a caller that needs one puts its own first).</summary>
    Public Function GerarClassToXML(Of T)(ByVal oObjeto As T) As String
        Using oEscritor As New IO.StringWriter()
            Using oXml As Xml.XmlWriter = Xml.XmlWriter.Create(oEscritor, New Xml.XmlWriterSettings With {.Indent = True, .OmitXmlDeclaration = True})
                Dim oSerializador As New Xml.Serialization.XmlSerializer(GetType(T))
                oSerializador.Serialize(oXml, oObjeto)
            End Using
            Return oEscritor.ToString()
        End Using
    End Function

End Class
