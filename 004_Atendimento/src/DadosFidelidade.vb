''' <summary>
''' The store's loyalty programme as the sale and the checkout read it from the settings: its type,
''' the service's address and brand, the folder of pending files, the store's code, and the
''' receipt the sale sends.
''' </summary>
Public Structure DadosFidelidade
    Public sTipo As String
    Public sUrl As String
    Public sBandeira As String
    Public sPasta As String
    Public sCodigo As String
    Public sCupom As String
End Structure
