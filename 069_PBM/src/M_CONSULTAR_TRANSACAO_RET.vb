''' <summary>
''' Maps the CONSULTAR_TRANSACAO_RET XML reply for XmlSerializer. clsCONSULTAR_TRANSACAO is the root
''' with STATUS, MSG and an AUTORIZACOES list, and each AUTORIZACAO element becomes one instance of
''' the nested AUTORIZACAO class. Every value is held as text, with no parsing or validation, and an
''' element missing from the reply leaves its property as Nothing.
''' </summary>
Public Class M_CONSULTAR_TRANSACAO_RET

    ''' <summary>
    ''' The root element must be CONSULTAR_TRANSACAO_RET with no namespace, or deserialization
    ''' throws an InvalidOperationException.
    ''' </summary>
    <Xml.Serialization.XmlRoot("CONSULTAR_TRANSACAO_RET")> _
    Public Class clsCONSULTAR_TRANSACAO


        Private _STATUS As String

        <Xml.Serialization.XmlElement("STATUS")> _
        Public Property STATUS() As String
            Get
                Return _STATUS
            End Get
            Set(ByVal value As String)
                _STATUS = value
            End Set
        End Property

        Private _MSG As String

        <Xml.Serialization.XmlElement("MSG")> _
        Public Property MSG() As String
            Get
                Return _MSG
            End Get
            Set(ByVal value As String)
                _MSG = value
            End Set
        End Property

        Private _AUTORIZACOES As AUTORIZACAO()

        ''' <summary>
        ''' Reads &lt;AUTORIZACOES&gt;&lt;AUTORIZACAO&gt;…&lt;/AUTORIZACAO&gt;&lt;/AUTORIZACOES&gt;
        ''' in document order. A missing wrapper gives Nothing and an empty wrapper gives a
        ''' zero-length array, so loops over the result must handle both.
        ''' </summary>
        <Xml.Serialization.XmlArray("AUTORIZACOES")> _
        <Xml.Serialization.XmlArrayItem("AUTORIZACAO")> _
        Public Property AUTORIZACOES As AUTORIZACAO()
            Get
                Return _AUTORIZACOES
            End Get
            Set(ByVal value As AUTORIZACAO())
                _AUTORIZACOES = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' With no Xml attributes on these members, each property name is the exact element name
    ''' expected inside AUTORIZACAO. Renaming a property silently leaves that value Nothing.
    ''' </summary>
    Public Class AUTORIZACAO

        Private _AUTORIZACAO_NUM As String
        Public Property AUTORIZACAO_NUM() As String
            Get
                Return _AUTORIZACAO_NUM
            End Get
            Set(ByVal value As String)
                _AUTORIZACAO_NUM = value
            End Set
        End Property

        Private _VALOR As String
        ''' <summary>
        ''' VALOR is text, so any arithmetic needs a conversion outside this class that matches the
        ''' reply's number format.
        ''' </summary>
        Public Property VALOR() As String
            Get
                Return _VALOR
            End Get
            Set(ByVal value As String)
                _VALOR = value
            End Set
        End Property

        Private _DATAPARCELA As String
        ''' <summary>
        ''' DATAPARCELA is kept as a string, so an unexpected date format does not fail
        ''' deserialization.
        ''' </summary>
        Public Property DATAPARCELA() As String
            Get
                Return _DATAPARCELA
            End Get
            Set(ByVal value As String)
                _DATAPARCELA = value
            End Set
        End Property

        Private _HISTORICO As String
        Public Property HISTORICO() As String
            Get
                Return _HISTORICO
            End Get
            Set(ByVal value As String)
                _HISTORICO = value
            End Set
        End Property

        Private _CARTAO As String
        Public Property CARTAO() As String
            Get
                Return _CARTAO
            End Get
            Set(ByVal value As String)
                _CARTAO = value
            End Set
        End Property

        Private _CODIMPORTACAO As String
        Public Property CODIMPORTACAO() As String
            Get
                Return _CODIMPORTACAO
            End Get
            Set(ByVal value As String)
                _CODIMPORTACAO = value
            End Set
        End Property

        Private _NOMECARTAO As String
        Public Property NOMECARTAO() As String
            Get
                Return _NOMECARTAO
            End Get
            Set(ByVal value As String)
                _NOMECARTAO = value
            End Set
        End Property

        Private _NOMETITULAR As String
        Public Property NOMETITULAR() As String
            Get
                Return _NOMETITULAR
            End Get
            Set(ByVal value As String)
                _NOMETITULAR = value
            End Set
        End Property

        Private _CODACESSO As String
        ''' <summary>
        ''' This CODACESSO belongs to each AUTORIZACAO in the reply and is separate from the
        ''' CodigoAcesso sent in a request's CREDENCIADO.
        ''' </summary>
        Public Property CODACESSO() As String
            Get
                Return _CODACESSO
            End Get
            Set(ByVal value As String)
                _CODACESSO = value
            End Set
        End Property


        Private _DATAVENCEMPR As String
        Public Property DATAVENCEMPR() As String
            Get
                Return _DATAVENCEMPR
            End Get
            Set(ByVal value As String)
                _DATAVENCEMPR = value
            End Set
        End Property




    End Class

End Class
