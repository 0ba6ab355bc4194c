''' <summary>
''' Holds one customer's registration, tax and address details as public string fields. They are
''' filled either one by one after the empty constructor or all at once through the parameterized
''' one.
''' </summary>
Public Class Cliente
  Public Codigo As String
  Public Nome As String
  Public Documento As String
  Public TipoContribuinte As String
  Public IE As String
  Public IM As String
  Public EMail As String
  Public Logradouro As String
  Public Numero As String
  Public Complemento As String
  Public Bairro As String
  Public CEP As String
  Public UF As String
  Public Municipio As String
  Public DDDFone As String
  Public Fone As String

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Callers must follow this parameter order, not the field order: UF comes before CEP here, so
  ''' swapped arguments put the state into CEP.
  ''' </summary>
  Public Sub New(pCodigo As String, pNome As String, pDocumento As String, pTipoContribuinte As String, pIE As String, pIM As String, pEMail As String, pLogradouro As String, pNumero As String, pComplemento As String, pBairro As String, pUF As String, pCEP As String, pMunicipio As String, pDDDFone As String, pFone As String)
    Me.Codigo = pCodigo
    Me.Nome = pNome
    Me.Documento = pDocumento
    Me.TipoContribuinte = pTipoContribuinte
    Me.IE = pIE
    Me.IM = pIM
    Me.EMail = pEMail
    Me.Logradouro = pLogradouro
    Me.Numero = pNumero
    Me.Complemento = pComplemento
    Me.Bairro = pBairro
    Me.UF = pUF
    Me.CEP = pCEP
    Me.Municipio = pMunicipio
    Me.DDDFone = pDDDFone
    Me.Fone = pFone
  End Sub
End Class
