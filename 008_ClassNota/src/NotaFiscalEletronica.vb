' Stores the header, authorization and total values of a NotaFiscalEletronica instance as String
' properties. Each is a direct get/set over its own private field, with no parsing, validation or
' conversion. Amounts, dates and codes are all text, so their format is whatever the caller
' assigns. The constructor sets nothing, so every String starts as Nothing and fPag0 as 0.
Imports System.Data.SqlClient
Imports System.Data.OleDb 'Biblioteca que contem as principais classes para comunicação com a Fonte de dados
Imports System.IO.File

Partial Public Class NotaFiscalEletronica
  ''' <summary>
  ''' Class-level Dim fields are Private, so dhEmisstr, horaEmisstr, dhSaiEntstr and horaSaiEntstr
  ''' are reachable only from code inside this class, and none of them has a property.
  ''' </summary>
  Dim dhEmisstr As String
  Dim horaEmisstr As String
  Dim dhSaiEntstr As String
  Dim horaSaiEntstr As String

  ''' <summary>
  ''' A private text field separate from retornoField, with no property giving access to it.
  ''' </summary>
  Dim xMotivo As String

  ''' <summary>
  ''' An Integer field that holds 0 until assigned.
  ''' </summary>
  Dim fPag0 As Integer

  ''' <summary>
  ''' Text, not Date, so any format can be stored; these are distinct from dataEmissaoField below.
  ''' </summary>
  Dim dtEmi As String
  Dim dhEmi As String


  ''' <summary>
  ''' Each backing field below serves exactly one public property of nearly the same name.
  ''' </summary>
  Private indPagamentoField As String
  Private serieField As String
  Private nNFField As String
  Private naturezaField As String
  Private dataEmissaoField As String
  Private tpNFField As String
  Private finalidadeField As String
  Private ambienteField As String
  Private cUFField As String

  Private chaveField As String
  Private statusField As String
  Private retornoField As String
  Private tpEmissaoField As String
  Private tpImpressoField As String
  Private nSiteAutorizacaoField As String
  Private versaoField As String
  Private digestValueField As String
  ''' <summary>
  ''' valorTotal and valorProdutos are Strings, so no arithmetic links them here.
  ''' </summary>
  Private valorTotalField As String
  Private valorProdutosField As String
  Private cMunFGField As String

  Private municipioField As String
  Private uFField As String

  ''' <summary>
  ''' Stores and returns the assigned value unchanged, Nothing included; every property below
  ''' follows the same pattern.
  ''' </summary>
  Public Property indPagamento As String
    Get
      Return indPagamentoField
    End Get
    Set(ByVal value As String)
      indPagamentoField = value
    End Set
  End Property

  Public Property serie As String
    Get
      Return serieField
    End Get
    Set(ByVal value As String)
      serieField = value
    End Set
  End Property

  Public Property nNF As String
    Get
      Return nNFField
    End Get
    Set(ByVal value As String)
      nNFField = value
    End Set
  End Property

  Public Property natureza As String
    Get
      Return naturezaField
    End Get
    Set(ByVal value As String)
      naturezaField = value
    End Set
  End Property

  Public Property dataEmissao As String
    Get
      Return dataEmissaoField
    End Get
    Set(ByVal value As String)
      dataEmissaoField = value
    End Set
  End Property

  Public Property tpNF As String
    Get
      Return tpNFField
    End Get
    Set(ByVal value As String)
      tpNFField = value
    End Set
  End Property

  Public Property finalidade As String
    Get
      Return finalidadeField
    End Get
    Set(ByVal value As String)
      finalidadeField = value
    End Set
  End Property

  Public Property ambiente As String
    Get
      Return ambienteField
    End Get
    Set(ByVal value As String)
      ambienteField = value
    End Set
  End Property

  Public Property cUF As String
    Get
      Return cUFField
    End Get
    Set(ByVal value As String)
      cUFField = value
    End Set
  End Property

  ''' <summary>
  ''' Stored as given, with no check on length or digits.
  ''' </summary>
  Public Property chave As String
    Get
      Return chaveField
    End Get
    Set(ByVal value As String)
      chaveField = value
    End Set
  End Property

  Public Property status As String
    Get
      Return statusField
    End Get
    Set(ByVal value As String)
      statusField = value
    End Set
  End Property

  Public Property retorno As String
    Get
      Return retornoField
    End Get
    Set(ByVal value As String)
      retornoField = value
    End Set
  End Property

  Public Property tpEmissao As String
    Get
      Return tpEmissaoField
    End Get
    Set(ByVal value As String)
      tpEmissaoField = value
    End Set
  End Property

  Public Property tpImpresso As String
    Get
      Return tpImpressoField
    End Get
    Set(ByVal value As String)
      tpImpressoField = value
    End Set
  End Property

  Public Property nSiteAutorizacao As String
    Get
      Return nSiteAutorizacaoField
    End Get
    Set(ByVal value As String)
      nSiteAutorizacaoField = value
    End Set
  End Property

  Public Property versao As String
    Get
      Return versaoField
    End Get
    Set(ByVal value As String)
      versaoField = value
    End Set
  End Property

  Public Property digestValue As String
    Get
      Return digestValueField
    End Get
    Set(ByVal value As String)
      digestValueField = value
    End Set
  End Property

  ''' <summary>
  ''' Assigning "1234.56" or "1.234,56" stores exactly that text; the property neither computes it
  ''' from valorProdutos nor reformats it.
  ''' </summary>
  Public Property valorTotal As String
    Get
      Return valorTotalField
    End Get
    Set(ByVal value As String)
      valorTotalField = value
    End Set
  End Property

  Public Property valorProdutos As String
    Get
      Return valorProdutosField
    End Get
    Set(ByVal value As String)
      valorProdutosField = value
    End Set
  End Property

  Public Property cMunFG As String
    Get
      Return cMunFGField
    End Get
    Set(ByVal value As String)
      cMunFGField = value
    End Set
  End Property

  Public Property municipio As String
    Get
      Return municipioField
    End Get
    Set(ByVal value As String)
      municipioField = value
    End Set
  End Property

  Public Property uF As String
    Get
      Return uFField
    End Get
    Set(ByVal value As String)
      uFField = value
    End Set
  End Property

  ''' <summary>
  ''' An empty constructor, so all fields keep their default values until the properties are set.
  ''' </summary>
  Public Sub New()

  End Sub
End Class
