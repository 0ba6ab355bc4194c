''' <summary>
''' Request filter for the card lookup. Every member is a String and nothing here checks or converts
''' values, so flags and dates are kept exactly as set. No XML attributes are declared, so
''' XmlSerializer output would use the property names as element names and the class name as root.
''' </summary>
Public Class M_CONSULTAR_CARTOES_PARAM

#Region "Campos"

    Private _CodigoAcesso As String

    Private _SenhaAcesso As String

    Private _CodigoEmpresa As String

    Private _MatriculaTitular As String

    Private _NomeTitular As String

    Private _CpfTitular As String

    Private _RgTitular As String

    ''' <summary>
    ''' Nothing leaves the status unset. Any text other than "1" or "0" is kept as is, not rejected.
    ''' </summary>
    Private _StatusCartao As String

    ''' <summary>
    ''' This is not a Boolean: only the texts "0" or "1" are listed, and a value such as "True" is
    ''' not converted to either.
    ''' </summary>
    Private _TrazerTodosCartoes As String

    ''' <summary>
    ''' Seven characters: a four-digit year, a hyphen and a two-digit month with a leading zero. No
    ''' parsing happens here, so a full date or a slash separator is kept unchanged.
    ''' </summary>
    Private _DataVencimento As String

#End Region

#Region "Objetos"

#End Region

#Region "Subclasses"

#End Region

#Region "Propriedades"

    ''' <summary>
    ''' (String) O Código de acesso disponibilizado pela PBM para acesso ao Webservice
    ''' </summary>
    Public Property CodigoAcesso As String
        Get
            Return Me._CodigoAcesso
        End Get
        Set(ByVal value As String)
            Me._CodigoAcesso = value
        End Set
    End Property

    ''' <summary>
    ''' (String) A senha de acesso disponibilizado pela PBM para acesso ao Webservice
    ''' </summary>
    Public Property SenhaAcesso As String
        Get
            Return Me._SenhaAcesso
        End Get
        Set(ByVal value As String)
            Me._SenhaAcesso = value
        End Set
    End Property

    ''' <summary>
    ''' (String) Identificador da empresa (Utilizar o web service LISTAR_EMPRESAS)
    ''' </summary>
    Public Property CodigoEmpresa As String
        Get
            Return Me._CodigoEmpresa
        End Get
        Set(ByVal value As String)
            Me._CodigoEmpresa = value
        End Set
    End Property

    ''' <summary>
    ''' Matricula do associado (Titular)
    ''' </summary>
    Public Property MatriculaTitular As String
        Get
            Return Me._MatriculaTitular
        End Get
        Set(ByVal value As String)
            Me._MatriculaTitular = value
        End Set
    End Property

    ''' <summary>
    ''' Nome do associado (Titular)
    ''' </summary>
    Public Property NomeTitular As String
        Get
            Return Me._NomeTitular
        End Get
        Set(ByVal value As String)
            Me._NomeTitular = value
        End Set
    End Property

    ''' <summary>
    ''' Documento do associado (Titular)
    ''' </summary>
    Public Property CpfTitular As String
        Get
            Return Me._CpfTitular
        End Get
        Set(ByVal value As String)
            Me._CpfTitular = value
        End Set
    End Property

    ''' <summary>
    ''' Documento Identidade ou Registro Profissional do associado
    ''' </summary>
    Public Property RgTitular As String
        Get
            Return Me._RgTitular
        End Get
        Set(ByVal value As String)
            Me._RgTitular = value
        End Set
    End Property

    ''' <summary>
    ''' (String) StatusCartao (NULLABLE) 
    '''     1 - Ativo
    '''     0 - Inativo
    ''' </summary>
    Public Property StatusCartao As String
        Get
            Return Me._StatusCartao
        End Get
        Set(ByVal value As String)
            Me._StatusCartao = value
        End Set
    End Property

    ''' <summary>
    ''' Trazer todos os cartões independente se o titular ou cartões estão bloqueados ou não
    '''     0   - Trazer apenas cartões não bloqueados
    '''     1   - Trazer todos os cartões
    ''' </summary>
    Public Property TrazerTodosCartoes As String
        Get
            Return Me._TrazerTodosCartoes
        End Get
        Set(ByVal value As String)
            Me._TrazerTodosCartoes = value
        End Set
    End Property

    ''' <summary>
    ''' (AAAA-MM) Trazer apenas os cartões com data de vencimento menor que a informada
    ''' </summary>
    Public Property DataVencimento As String
        Get
            Return Me._DataVencimento
        End Get
        Set(ByVal value As String)
            Me._DataVencimento = value
        End Set
    End Property

#End Region

#Region "Construtores"

#End Region

#Region "Métodos"

#End Region

#Region "Funções"

#End Region

End Class
