''' <summary>
''' Holds one submission record: send date (nullable and as text), file, type, reference start and
''' end, hash, two message fields and a sent flag. All values except DataEnvio are strings. Callers
''' create it with the empty constructor and then fill it through f.
''' </summary>
Public Class clsEnvios
    Public DataEnvio As Date?
    Public DataEnvioStr As String
    Public Arquivo As String
    Public Tipo As String
    Public DataInicio As String
    Public DataFim As String
    Public Hash As String
    Public MensagemAnvisa As String
    Public MensagemValidacao As String
    Public Enviado As String


    ''' <summary>
    ''' Leaves every field Nothing until f is called.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies the ten arguments into the fields in declaration order, overwriting any earlier
    ''' values.
    ''' </summary>
    Public Sub f(ByVal pDataEnvio As Date?, ByVal pDataEnvioStr As String, ByVal pArquivo As String, ByVal pTipo As String, ByVal pDataInicio As String, ByVal pDataFim As String, ByVal pHash As String,
                 ByVal pMensagemAnvisa As String, ByVal pMensagemValidacao As String, ByVal pEnviado As String)

        DataEnvio = pDataEnvio
        DataEnvioStr = pDataEnvioStr
        Arquivo = pArquivo
        Tipo = pTipo
        DataInicio = pDataInicio
        DataFim = pDataFim
        Hash = pHash
        MensagemAnvisa = pMensagemAnvisa
        MensagemValidacao = pMensagemValidacao
        Enviado = pEnviado
    End Sub

End Class
