''' <summary>
''' Shapes the CONSULTAR_TRANSACAO_PARAM request for XmlSerializer. The root holds a CREDENCIADO
''' element carrying CODACESSO and SENHA, plus a TRANSID element. Root members are public fields
''' that the serializer writes directly, and any left as Nothing are omitted from the output.
''' </summary>
Public Class M_CONSULTAR_TRANSACAO

    <Xml.Serialization.XmlRoot("CONSULTAR_TRANSACAO_PARAM")> _
    Public Class CONSULTAR_TRANSACAO


        <Xml.Serialization.XmlElement("CREDENCIADO")> _
        Public Credenciado As CREDENCIADO
        <Xml.Serialization.XmlElement("TRANSID")> _
        Public TRANSID As String

    End Class


    ''' <summary>
    ''' This type is distinct from M_LISTAR_EMPRESAS.CREDENCIADO even though both have the same
    ''' members, so instances of one cannot be passed where the other is expected.
    ''' </summary>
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
