''' <summary>
''' Maps the CONSULTAR_CARTOES_RET XML reply for XmlSerializer. clsCONSULTAR_CARTOES is the root,
''' holding STATUS, MSG and a CARTOES list, and each CARTAO element in that list becomes one
''' instance of the nested CARTAO class. The outer class only groups these two types and holds no
''' state of its own. Every field is plain storage behind a get/set pair, and nothing here validates
''' or converts, so each value reaches callers as the text found in the XML. DATA_CADASTRO is the
''' one exception, because it is typed Object.
''' </summary>
Public Class M_CONSULTAR_CARTOES_RET

#Region "Subclasses"

    ''' <summary>
    ''' The root element must be named CONSULTAR_CARTOES_RET with no namespace, or XmlSerializer
    ''' rejects the document with an InvalidOperationException. The class name never appears in the
    ''' XML, so renaming the class leaves the mapping intact.
    ''' </summary>
    <Xml.Serialization.XmlRoot("CONSULTAR_CARTOES_RET")> _
    Public Class clsCONSULTAR_CARTOES


        Private _STATUS As String

        ''' <summary>
        ''' A missing STATUS element leaves Nothing, while an empty &lt;STATUS/&gt; gives an empty
        ''' string. Callers reading the status have to handle both.
        ''' </summary>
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

        ''' <summary>
        ''' MSG is read independently of STATUS and neither is interpreted here, so any success test
        ''' has to compare their text.
        ''' </summary>
        <Xml.Serialization.XmlElement("MSG")> _
        Public Property MSG() As String
            Get
                Return _MSG
            End Get
            Set(ByVal value As String)
                _MSG = value
            End Set
        End Property

        Private _CARTOES As CARTAO()

        ''' <summary>
        ''' Expects &lt;CARTOES&gt;&lt;CARTAO&gt;…&lt;/CARTAO&gt;…&lt;/CARTOES&gt;, and each CARTAO
        ''' child becomes one array element in document order. A missing wrapper leaves Nothing, an
        ''' empty wrapper gives a zero-length array, and code that loops over the cards must allow
        ''' for both. Children with other names inside the wrapper are skipped.
        ''' </summary>
        <Xml.Serialization.XmlArray("CARTOES")> _
        <Xml.Serialization.XmlArrayItem("CARTAO")> _
        Public Property CARTOES As CARTAO()
            Get
                Return _CARTOES
            End Get
            Set(ByVal value As CARTAO())
                _CARTOES = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' None of these members has an Xml attribute, so XmlSerializer uses each property name
    ''' verbatim, case-sensitively, as the child element name. Renaming a property makes that value
    ''' stop being read, and it stays Nothing without any error. The item element name comes from
    ''' XmlArrayItem on CARTOES, not from this type's name. Deserialization relies on the implicit
    ''' public parameterless constructor and on every property keeping a public setter.
    ''' </summary>
    Public Class CARTAO

        Private _CARTAO_ID As String
        ''' <summary>
        ''' Kept as text, so identifiers with leading zeros keep their exact form.
        ''' </summary>
        Public Property CARTAO_ID As String
            Get
                Return _CARTAO_ID
            End Get
            Set(ByVal value As String)
                _CARTAO_ID = value
            End Set
        End Property

        Private _CARTAO_LIB As String
        Public Property CARTAO_LIB As String
            Get
                Return _CARTAO_LIB
            End Get
            Set(ByVal value As String)
                _CARTAO_LIB = value
            End Set
        End Property

        Private _CARTAO_NOME As String
        Public Property CARTAO_NOME As String
            Get
                Return _CARTAO_NOME
            End Get
            Set(ByVal value As String)
                _CARTAO_NOME = value
            End Set
        End Property

        Private _CARTAO_SEXO As String
        ''' <summary>
        ''' CARTAO_SEXO and SEXO further down are separate elements, and each is filled only from
        ''' its own element.
        ''' </summary>
        Public Property CARTAO_SEXO As String
            Get
                Return _CARTAO_SEXO
            End Get
            Set(ByVal value As String)
                _CARTAO_SEXO = value
            End Set
        End Property

        Private _TITULAR_ID As String
        ''' <summary>
        ''' Each CARTAO object keeps its own copy of the TITULAR_* values read from its element.
        ''' Nothing here links or deduplicates cards that share a TITULAR_ID.
        ''' </summary>
        Public Property TITULAR_ID As String
            Get
                Return _TITULAR_ID
            End Get
            Set(ByVal value As String)
                _TITULAR_ID = value
            End Set
        End Property

        Private _TITULAR_MATRICULA As String
        Public Property TITULAR_MATRICULA As String
            Get
                Return _TITULAR_MATRICULA
            End Get
            Set(ByVal value As String)
                _TITULAR_MATRICULA = value
            End Set
        End Property

        Private _TITULAR_NOME As String
        Public Property TITULAR_NOME As String
            Get
                Return _TITULAR_NOME
            End Get
            Set(ByVal value As String)
                _TITULAR_NOME = value
            End Set
        End Property

        Private _TITULAR_CPF As String
        ''' <summary>
        ''' Stored exactly as received, with no digit check or formatting, so punctuated and bare
        ''' forms both pass through unchanged.
        ''' </summary>
        Public Property TITULAR_CPF As String
            Get
                Return _TITULAR_CPF
            End Get
            Set(ByVal value As String)
                _TITULAR_CPF = value
            End Set
        End Property

        Private _TITULAR_RG As String
        Public Property TITULAR_RG As String
            Get
                Return _TITULAR_RG
            End Get
            Set(ByVal value As String)
                _TITULAR_RG = value
            End Set
        End Property

        Private _TITULAR_LIB As String
        Public Property TITULAR_LIB As String
            Get
                Return _TITULAR_LIB
            End Get
            Set(ByVal value As String)
                _TITULAR_LIB = value
            End Set
        End Property

        Private _TITULAR_LIMITEMES As String
        ''' <summary>
        ''' Both monthly limit values are strings. Any arithmetic needs a conversion outside this
        ''' class that matches the number format the reply uses.
        ''' </summary>
        Public Property TITULAR_LIMITEMES As String
            Get
                Return _TITULAR_LIMITEMES
            End Get
            Set(ByVal value As String)
                _TITULAR_LIMITEMES = value
            End Set
        End Property

        Private _CARTAO_LIMITEMES As String
        Public Property CARTAO_LIMITEMES As String
            Get
                Return _CARTAO_LIMITEMES
            End Get
            Set(ByVal value As String)
                _CARTAO_LIMITEMES = value
            End Set
        End Property

        Private _EMPRESA_ID As String
        Public Property EMPRESA_ID As String
            Get
                Return _EMPRESA_ID
            End Get
            Set(ByVal value As String)
                _EMPRESA_ID = value
            End Set
        End Property

        Private _EMPRESA_LIB As String
        Public Property EMPRESA_LIB As String
            Get
                Return _EMPRESA_LIB
            End Get
            Set(ByVal value As String)
                _EMPRESA_LIB = value
            End Set
        End Property

        Private _EMPRESA_NOME As String
        Public Property EMPRESA_NOME As String
            Get
                Return _EMPRESA_NOME
            End Get
            Set(ByVal value As String)
                _EMPRESA_NOME = value
            End Set
        End Property

        Private _EMPRESA_OBS1 As String
        ''' <summary>
        ''' The three EMPRESA_OBS elements map one to one onto these properties. An extra numbered
        ''' element would be dropped unless a matching property is added.
        ''' </summary>
        Public Property EMPRESA_OBS1 As String
            Get
                Return _EMPRESA_OBS1
            End Get
            Set(ByVal value As String)
                _EMPRESA_OBS1 = value
            End Set
        End Property

        Private _EMPRESA_OBS2 As String
        Public Property EMPRESA_OBS2 As String
            Get
                Return _EMPRESA_OBS2
            End Get
            Set(ByVal value As String)
                _EMPRESA_OBS2 = value
            End Set
        End Property

        Private _EMPRESA_OBS3 As String
        Public Property EMPRESA_OBS3 As String
            Get
                Return _EMPRESA_OBS3
            End Get
            Set(ByVal value As String)
                _EMPRESA_OBS3 = value
            End Set
        End Property

        Private _TITULAR_OBS1 As String
        Public Property TITULAR_OBS1 As String
            Get
                Return _TITULAR_OBS1
            End Get
            Set(ByVal value As String)
                _TITULAR_OBS1 = value
            End Set
        End Property

        Private _TITULAR_OBS2 As String
        Public Property TITULAR_OBS2 As String
            Get
                Return _TITULAR_OBS2
            End Get
            Set(ByVal value As String)
                _TITULAR_OBS2 = value
            End Set
        End Property

        Private _CARTAO_IMPORTACAO As String
        Public Property CARTAO_IMPORTACAO As String
            Get
                Return _CARTAO_IMPORTACAO
            End Get
            Set(ByVal value As String)
                _CARTAO_IMPORTACAO = value
            End Set
        End Property

        Private _CARTAO_NUMERO As String
        ''' <summary>
        ''' CARTAO_NUMERO and CARTAO_DIGITO are read as two separate elements, and nothing here
        ''' combines them.
        ''' </summary>
        Public Property CARTAO_NUMERO As String
            Get
                Return _CARTAO_NUMERO
            End Get
            Set(ByVal value As String)
                _CARTAO_NUMERO = value
            End Set
        End Property

        Private _CARTAO_DIGITO As String
        Public Property CARTAO_DIGITO As String
            Get
                Return _CARTAO_DIGITO
            End Get
            Set(ByVal value As String)
                _CARTAO_DIGITO = value
            End Set
        End Property

        Private _EMPRESA_BLOQATEPGTO As String
        Public Property EMPRESA_BLOQATEPGTO As String
            Get
                Return _EMPRESA_BLOQATEPGTO
            End Get
            Set(ByVal value As String)
                _EMPRESA_BLOQATEPGTO = value
            End Set
        End Property

        Private _EMPRESA_TODOSSEG As String
        Public Property EMPRESA_TODOSSEG As String
            Get
                Return _EMPRESA_TODOSSEG
            End Get
            Set(ByVal value As String)
                _EMPRESA_TODOSSEG = value
            End Set
        End Property

        Private _CARTAO_DETITULAR As String
        Public Property CARTAO_DETITULAR As String
            Get
                Return _CARTAO_DETITULAR
            End Get
            Set(ByVal value As String)
                _CARTAO_DETITULAR = value
            End Set
        End Property

        Private _SALDO_DEVEDOR As String
        ''' <summary>
        ''' Balance values such as SALDO_DEVEDOR and SALDO_RESTANTE stay as strings. A malformed
        ''' amount therefore does not stop deserialization, and it only fails later if a caller
        ''' parses it.
        ''' </summary>
        Public Property SALDO_DEVEDOR As String
            Get
                Return _SALDO_DEVEDOR
            End Get
            Set(ByVal value As String)
                _SALDO_DEVEDOR = value
            End Set
        End Property

        Private _SALDO_RESTANTE As String
        Public Property SALDO_RESTANTE As String
            Get
                Return _SALDO_RESTANTE
            End Get
            Set(ByVal value As String)
                _SALDO_RESTANTE = value
            End Set
        End Property

        Private _PROG_DESC As String
        Public Property PROG_DESC As String
            Get
                Return _PROG_DESC
            End Get
            Set(ByVal value As String)
                _PROG_DESC = value
            End Set
        End Property

        Private _STATUS_CARTAO As String
        ''' <summary>
        ''' Per-card value, distinct from the reply-level STATUS on clsCONSULTAR_CARTOES.
        ''' </summary>
        Public Property STATUS_CARTAO As String
            Get
                Return _STATUS_CARTAO
            End Get
            Set(ByVal value As String)
                _STATUS_CARTAO = value
            End Set
        End Property

        Private _FIDELIDADE As String
        Public Property FIDELIDADE As String
            Get
                Return _FIDELIDADE
            End Get
            Set(ByVal value As String)
                _FIDELIDADE = value
            End Set
        End Property

        Private _SALDO_PONTOS As String
        Public Property SALDO_PONTOS As String
            Get
                Return _SALDO_PONTOS
            End Get
            Set(ByVal value As String)
                _SALDO_PONTOS = value
            End Set
        End Property

        Private _LOGRADOURO As String
        ''' <summary>
        ''' Each address part is its own element with its own property. An absent part leaves that
        ''' property Nothing without affecting the others.
        ''' </summary>
        Public Property LOGRADOURO As String
            Get
                Return _LOGRADOURO
            End Get
            Set(ByVal value As String)
                _LOGRADOURO = value
            End Set
        End Property

        Private _NUMERO As String
        Public Property NUMERO As String
            Get
                Return _NUMERO
            End Get
            Set(ByVal value As String)
                _NUMERO = value
            End Set
        End Property

        Private _COMPLEMENTO As String
        Public Property COMPLEMENTO As String
            Get
                Return _COMPLEMENTO
            End Get
            Set(ByVal value As String)
                _COMPLEMENTO = value
            End Set
        End Property

        Private _BAIRRO As String
        Public Property BAIRRO As String
            Get
                Return _BAIRRO
            End Get
            Set(ByVal value As String)
                _BAIRRO = value
            End Set
        End Property

        Private _CIDADE As String
        Public Property CIDADE As String
            Get
                Return _CIDADE
            End Get
            Set(ByVal value As String)
                _CIDADE = value
            End Set
        End Property

        Private _ESTADO As String
        Public Property ESTADO As String
            Get
                Return _ESTADO
            End Get
            Set(ByVal value As String)
                _ESTADO = value
            End Set
        End Property

        Private _CEP As String
        Public Property CEP As String
            Get
                Return _CEP
            End Get
            Set(ByVal value As String)
                _CEP = value
            End Set
        End Property

        Private _TELEFONE1 As String
        Public Property TELEFONE1 As String
            Get
                Return _TELEFONE1
            End Get
            Set(ByVal value As String)
                _TELEFONE1 = value
            End Set
        End Property

        Private _TELEFONE2 As String
        Public Property TELEFONE2 As String
            Get
                Return _TELEFONE2
            End Get
            Set(ByVal value As String)
                _TELEFONE2 = value
            End Set
        End Property

        Private _CELULAR As String
        Public Property CELULAR As String
            Get
                Return _CELULAR
            End Get
            Set(ByVal value As String)
                _CELULAR = value
            End Set
        End Property

        Private _EMAIL As String
        Public Property EMAIL As String
            Get
                Return _EMAIL
            End Get
            Set(ByVal value As String)
                _EMAIL = value
            End Set
        End Property

        Private _DATA_NASCIMENTO As String
        ''' <summary>
        ''' The dates in CARTAO are typed String rather than Date, so no date format is imposed and
        ''' an unexpected format cannot make deserialization throw. Any parsing happens later,
        ''' against whatever format the reply sends.
        ''' </summary>
        Public Property DATA_NASCIMENTO As String
            Get
                Return _DATA_NASCIMENTO
            End Get
            Set(ByVal value As String)
                _DATA_NASCIMENTO = value
            End Set
        End Property

        Private _DATA_EMISSAO_RG As String
        Public Property DATA_EMISSAO_RG As String
            Get
                Return _DATA_EMISSAO_RG
            End Get
            Set(ByVal value As String)
                _DATA_EMISSAO_RG = value
            End Set
        End Property

        Private _ORGAO_EMISSOR_RG As String
        Public Property ORGAO_EMISSOR_RG As String
            Get
                Return _ORGAO_EMISSOR_RG
            End Get
            Set(ByVal value As String)
                _ORGAO_EMISSOR_RG = value
            End Set
        End Property

        Private _ESTADO_EMISSOR_RG As String
        Public Property ESTADO_EMISSOR_RG As String
            Get
                Return _ESTADO_EMISSOR_RG
            End Get
            Set(ByVal value As String)
                _ESTADO_EMISSOR_RG = value
            End Set
        End Property

        Private _SEXO As String
        Public Property SEXO As String
            Get
                Return _SEXO
            End Get
            Set(ByVal value As String)
                _SEXO = value
            End Set
        End Property

        Private _OBS_REFERENCIA As String
        Public Property OBS_REFERENCIA As String
            Get
                Return _OBS_REFERENCIA
            End Get
            Set(ByVal value As String)
                _OBS_REFERENCIA = value
            End Set
        End Property

        Private _MAE As String
        Public Property MAE As String
            Get
                Return _MAE
            End Get
            Set(ByVal value As String)
                _MAE = value
            End Set
        End Property

        Private _PAI As String
        Public Property PAI As String
            Get
                Return _PAI
            End Get
            Set(ByVal value As String)
                _PAI = value
            End Set
        End Property

        ''' <summary>
        ''' This field is declared without an As clause, so it is Object, and the property is Object
        ''' as well. Unlike its sibling members, the value cannot be assumed to be a String, and
        ''' callers must check its runtime type before treating it as text or a date.
        ''' </summary>
        Private _DATA_CADASTRO
        Public Property DATA_CADASTRO() As Object
            Get
                Return _DATA_CADASTRO
            End Get
            Set(ByVal value As Object)
                _DATA_CADASTRO = value
            End Set
        End Property

        Private _DATA_ALTERACAO As String
        ''' <summary>
        ''' DATA_ALTERACAO is a String while DATA_CADASTRO is an Object, so the two dates reach
        ''' callers in different forms.
        ''' </summary>
        Public Property DATA_ALTERACAO As String
            Get
                Return _DATA_ALTERACAO
            End Get
            Set(ByVal value As String)
                _DATA_ALTERACAO = value
            End Set
        End Property

    End Class


#End Region

End Class
