''' <summary>
''' Holds the header choices for a standalone note, namely series, document type, purpose and
''' operation nature, together with its customer.
''' </summary>
Public Class clsNotasAvulsas
  ''' <summary>
  ''' Neither constructor sets this field, so callers must assign a Cliente themselves.
  ''' </summary>
  Public oCliente As Cliente = Nothing
  Public Serie As String
  Public TipoDocumento As String
  Public Finalidade As String
  Public NaturezaOperacao As String

  Public Sub New()
  End Sub

  Public Sub New(pSerie As String, pTipoDocumento As String, pFinalidade As String, pNaturezaOperacao As String)
    Me.Serie = pSerie
    Me.TipoDocumento = pTipoDocumento
    Me.Finalidade = pFinalidade
    Me.NaturezaOperacao = pNaturezaOperacao
  End Sub
End Class
