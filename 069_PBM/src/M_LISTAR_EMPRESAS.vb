''' <summary>
''' Shapes the LISTAR_EMPRESAS_PARAM request for XmlSerializer. The root's public Credenciado field
''' is written as a CREDENCIADO element containing CODACESSO and SENHA, and if the field is left as
''' Nothing the element is omitted.
''' </summary>
Public Class M_LISTAR_EMPRESAS

    <Xml.Serialization.XmlRoot("LISTAR_EMPRESAS_PARAM")> _
    Public Class LISTAR_EMPRESAS
        <Xml.Serialization.XmlElement("CREDENCIADO")> _
        Public Credenciado As CREDENCIADO
    End Class
    Public Class CREDENCIADO

        Private _CodigoAcesso As String
        <Xml.Serialization.XmlElement("CODACESSO")> _
        Public Property CodigoAcesso() As String
            Get
                Return _CodigoAcesso
            End Get
            Set(ByVal value As String)
                _CodigoAcesso = value
            End Set
        End Property

        Private _SenhaAcesso As String
        <Xml.Serialization.XmlElement("SENHA")> _
        Public Property SenhaAcesso() As String
            Get
                Return _SenhaAcesso
            End Get
            Set(ByVal value As String)
                _SenhaAcesso = value
            End Set
        End Property

    End Class

End Class
