' Holds the connection settings for the remote document service and builds its shared SOAP client
' on demand. DefaultDadosWS fills a WSCfg with production values, and switches to homologation
' values when certain source files sit two folders up. IniciarWS then calls BuscarDadosWS after
' those defaults, builds an HTTPS binding and keeps the client in _ws until ReiniciarWS clears it.
' RetornoOk decides success from CodigoInvoicy and SitCodigoSefaz in a response. The enums name
' the integration modes and the operation names that FormAguarde.Executar dispatches on, and the
' classes Inutilizacao, DescartarDocumento and SubstituirDocumento are laid out for XML
' serialization.
Imports System.IO
Imports System.Windows.Forms
Imports Auxiliares
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Reflection
Imports System.ComponentModel
Imports System.ServiceModel.Channels
Imports System.Threading
Imports NotaParceiros
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Serialization

Partial Public Class clsInvoicy
    Partial Public Class WS
        ''' <summary>
        ''' A value type: callees such as DefaultDadosWS can only fill the caller's copy because it
        ''' is passed ByRef, and fields that are never set stay Nothing or 0.
        ''' </summary>
        Public Structure WSCfg
            Dim sURL As String
            ' Chave Providers PK
            Dim sEmpPK As String
            ' Chave da Empresa por CPF/CNPJ
            Dim sEmpCO As String
            ' Chave da Empresa por Certificado Assinante
            Dim sEmpCA As String
            ' 1 - Produção
            ' 2 - Homologação
            Dim sTpAmb As String
            ' Indica para Invoicy que o CNPJ pertence ao Grupo Tributário de Teste
            '    Essa propriedade só pode ser retornada em Producão ( sTpAmb = 1 )
            Dim sCNPJTST As String
            Dim sVersao As String
            Dim sPathXMLPDF As String
            Dim PassWord As String
            Dim UserName As String
            Dim Port As String
            Dim sIntegradorCNPJ As String
            Dim sConectorPathEnvio As String
            Dim sConectorPathResposta As String
            Dim sConectorPathXMLPDF As String
            Dim sConectorImprimir As String
            Dim sConectorApelidoImpressora As String
            Dim TimeOut As Integer
            Dim iConectorTimeOut As Integer
            Dim sConnectionType As String
            Dim sProxy As String
            Dim sProxyConnection As String
            Dim sProxyPassWord As String
            Dim sProxyPort As String
            Dim sProxyUserName As String
        End Structure

        ''' <summary>
        ''' Sets fixed values only; fields not assigned here, such as the proxy and user settings,
        ''' keep whatever the caller's WSCfg already held.
        ''' </summary>
        Public Shared Sub DefaultDadosWS(ByRef strCfg As WSCfg)
            ' PRODUCAO WSA
            strCfg.sURL = "https://app.invoicy.com.br/arecepcao.aspx"

            ' Mudar o campo empPK para localizar no suportecfg o ID e Keyword WSA + ID do tenant
            strCfg.sEmpPK = "EMP_PK_PLACEHOLDER"

            ' Chave da Empresa por CPF/CPNJ
            strCfg.sEmpCO = ""

            ' Chave da Empresa por Certificado Assinate
            strCfg.sEmpCA = ""

            ' PRODUCAO WSA
            strCfg.sTpAmb = "1"

            strCfg.sVersao = "4.00"
            ' A relative path, resolved against the working directory, unlike the absolute
            ' connector paths below.
            strCfg.sPathXMLPDF = "XML\NFE\SEFAZ\"

            strCfg.sConectorPathEnvio = "c:\ConectorInvoicy\Envio\"
            strCfg.sConectorPathResposta = "c:\ConectorInvoicy\Retorno\"
            strCfg.sConectorPathXMLPDF = "c:\ConectorInvoicy\Arquivos\"
            strCfg.sConectorImprimir = "N"
            strCfg.sConectorApelidoImpressora = "ConectorPrint"

            ' These paths are relative to the current directory, so the homologation address and
            ' sTpAmb 2 apply only when the process runs two folders below a directory holding one
            ' of these files.
            If IO.File.Exists("..\..\FormEvteVik.vb") OrElse File.Exists("..\..\FormMain.cs") Then
                ' HOMOLOGAÇÃO WSA 
                strCfg.sURL = "https://homolog.invoicy.com.br/arecepcao.aspx"
                strCfg.sTpAmb = "2"

                strCfg.sEmpCA = "EMP_CA_PLACEHOLDER_1"
                strCfg.sCNPJTST = "11222333000181"

                ' TESTE
                strCfg.sEmpCA = "EMP_CA_PLACEHOLDER_2"
                strCfg.sCNPJTST = "11444777000161"

                strCfg.sEmpCA = "EMP_CA_PLACEHOLDER_3"
                strCfg.sCNPJTST = "12345678000195"

            End If

        End Sub
        ''' <summary>
        ''' Hashes the UTF-8 bytes and writes each of the 16 hash bytes as two lowercase hex digits,
        ''' giving 32 characters; the same text always yields the same string.
        ''' </summary>
        Friend Shared Function GetMD5(sDocumento As String) As String
            Using oMD5 As MD5 = MD5.Create()

                ' Convert the input string to a byte array and compute the hash. 
                Dim data As Byte() = oMD5.ComputeHash(Encoding.UTF8.GetBytes(sDocumento))

                ' Create a new Stringbuilder to collect the bytes 
                ' and create a string.
                Dim sBuilder As New StringBuilder()

                ' Loop through each byte of the hashed data  
                ' and format each one as a hexadecimal string. 
                Dim i As Integer
                For i = 0 To data.Length - 1
                    sBuilder.Append(data(i).ToString("x2"))
                Next i

                ' Return the hexadecimal string.
                Return sBuilder.ToString()

            End Using
        End Function
        ''' <summary>
        ''' Unlike GetMD5, this returns Base64: the 20 SHA-1 bytes become 28 characters ending in
        ''' one '='.
        ''' </summary>
        Friend Shared Function GetHashSHA1(sTexto As String) As String

            Using SHA1 As New SHA1Managed
                Return Convert.ToBase64String(SHA1.ComputeHash(Encoding.UTF8.GetBytes(sTexto)))
            End Using
        End Function

        ''' <summary>
        ''' Builds the client only when _ws is Nothing, so settings are read once per client; the
        ''' function returns True when a client exists, and any failure raises an exception prefixed
        ''' WS-IniciarWS instead of returning False.
        ''' </summary>
        Friend Shared Function IniciarWS(ByVal wTela As IWin32Window) As Boolean
            Dim endpoint As EndpointAddress = Nothing
            Dim bRet As Boolean = False
            Try
                If _ws Is Nothing Then
                    DefaultDadosWS(_strCfg)
                    ' Called after the defaults, so anything it writes into _strCfg takes
                    ' precedence over them.
                    BuscarDadosWS(wTela, _strCfg, _sSecaoCfg, Auxiliar.TipoConexao.Padrao, "RW")

                    oBinding = New BasicHttpBinding
                    With oBinding
                        .Name = "recepcaoSoapBinding"
                        .CloseTimeout = TimeSpan.FromMinutes(1)
                        .OpenTimeout = TimeSpan.FromMinutes(1)
                        .ReceiveTimeout = TimeSpan.FromMinutes(4)
                        .SendTimeout = TimeSpan.FromMinutes(1)
                        ' Transport security means the configured URL must use https.
                        .Security.Mode = BasicHttpSecurityMode.Transport
                        ' Int32.MaxValue, the largest size allowed, so large responses are not
                        ' rejected for size.
                        .MaxReceivedMessageSize = 2147483647
                    End With

                    endpoint = New EndpointAddress(_strCfg.sURL)

                    ' Each key is logged only as **** or as empty, which shows whether it is set
                    ' without writing its value.
                    CriaLog("IniciarWS (" & _oData.DToCT(Date.Now) & ")" & vbCrLf &
                            "   URL  : " & _strCfg.sURL & vbCrLf &
                            "   EMPPK: " & If(String.IsNullOrEmpty(_strCfg.sEmpPK), "", "****") & vbCrLf &
                            "   EMPCA: " & If(String.IsNullOrEmpty(_strCfg.sEmpCA), "", "****") & vbCrLf &
                            "   EMPCO: " & If(String.IsNullOrEmpty(_strCfg.sEmpCO), "", "****") & vbCrLf,
                            _sTerminal)

                    _ws = New wsInvoicy.recepcaoSoapPortClient(oBinding, endpoint)
                End If
            Catch ex As Exception
                bRet = False
                _ws = Nothing
                Throw New Exception("WS-IniciarWS - " & vbCrLf & ex.Message)
            Finally
                ' Runs on success and failure alike, but after the Catch rethrows, this value is
                ' never returned.
                bRet = _ws IsNot Nothing
            End Try
            Return bRet
        End Function
        ''' <summary>
        ''' Dropping the client makes the next IniciarWS reread the defaults and stored settings and
        ''' build a new binding.
        ''' </summary>
        Friend Shared Sub ReiniciarWS()
            _ws = Nothing
        End Sub
        ''' <summary>
        ''' There are two routes to True. A CodigoInvoicy of 100 passes if SitCodigoSefaz is empty
        ''' or is 100, 101, 102 or 135. Failing that, a SitCodigoSefaz of 100, 108 or 109 with a
        ''' non-blank key and XML passes, and the caller sees, through ByRef, CodigoInvoicy
        ''' rewritten to 100 with the authority's description. For example, codes 100 and 204 fail
        ''' both tests.
        ''' </summary>
        Public Shared Function RetornoOk(ByRef strResposta As ClassPublicas.strResposta) As Boolean

            Dim bRet As Boolean = False
            If Not String.IsNullOrEmpty(strResposta.CodigoInvoicy) Then
                bRet = (strResposta.CodigoInvoicy = "100")
            End If
            If bRet Then
                ' NOTAS OK
                ' Verificar se Ret Sefaz contem um codigo de Ok
                '135 - Evento registrado e vinculado a NF-e
                If Not String.IsNullOrEmpty(strResposta.SitCodigoSefaz) Then
                    bRet = (strResposta.SitCodigoSefaz = "100" OrElse
                            strResposta.SitCodigoSefaz = "101" OrElse
                            strResposta.SitCodigoSefaz = "135" OrElse
                            strResposta.SitCodigoSefaz = "102")
                End If
            End If
            If Not bRet Then
                ' INUTILIZADAS
                bRet = (strResposta.SitCodigoSefaz = "100" OrElse
                        strResposta.SitCodigoSefaz = "108" OrElse
                        strResposta.SitCodigoSefaz = "109") AndAlso
                       Not String.IsNullOrEmpty((strResposta.sChave & "").Trim) AndAlso
                       Not String.IsNullOrEmpty((strResposta.sXMLNFe & "").Trim)
                If bRet Then
                    ' SE SEFAZ INUTILIZOU ALTERA CODIGO PARA 100
                    strResposta.CodigoInvoicy = "100"
                    strResposta.DescricaoInvoicy = strResposta.SitDescricaoSefaz
                End If
            End If

            Return bRet

        End Function

    End Class

    ''' <summary>
    ''' Values run from 0 to 6 in declaration order.
    ''' </summary>
    Public Enum enumIntegracao
        NENHUMA = 0
        InvoicyWS
        ConectorInvoicy
        ConectorInvoicySS
        IntegradorInvoicy
        IntegradorInvoicySS
        Simulador
    End Enum
    ''' <summary>
    ''' Executar has a case for each member.
    ''' </summary>
    Public Enum enumFuncoesPadroes
        <Description("Enviar NFe")> EnviarNFe = 0
        <Description("Download do XML")> DownloadXML
    End Enum
    ' The service's addresses a function goes to: its reception, or its query (XML download).
    Public Enum enumURLs
        Recepcao = 0
        Consulta
    End Enum
    ''' <summary>
    ''' Each member has its own case in Executar.
    ''' </summary>
    Public Enum enum_ADM
        <Description("Cancelamento")> Cancelamento = 0
        <Description("CC-e e Manisfestação do Destinatário")> CCe
        <Description("Inutilização")> Inutilizacao
        <Description("Reimprimir DANFE")> ReimprimirDanfe
    End Enum
End Class

Friend Module EnumExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsAny(Of T As {Structure, IComparable})(ByVal [Enum] As T, ByVal ParamArray Args As T()) As Boolean
        Return Args.Where(Function(a) [Enum].Equals(a)).Any
    End Function

End Module

Namespace Invoicy

    ''' <summary>
    ''' XmlSerializer writes each public field as a child element under this root name and omits
    ''' fields that are Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("Inutilizacao")>
    Public Class Inutilizacao
        Public ModeloDocumento, Versao, ChaveParceiro, ChaveAcesso As String
        Public CnpjEmissor, tpAmb, NumeroInicial As String
        Public NumeroFinal, Serie, Justificativa As String
    End Class

    ''' <summary>
    ''' The root element name comes from XmlRoot, so renaming the class leaves the XML unchanged.
    ''' </summary>
    <XmlRoot("DescartarDocumento")>
    Public Class DescartarDocumento

        Public ModeloDocumento As String
        Public ChaveAcesso As String
        Public ChaveParceiro As String
        Public tpAmb As String
        Public CNPJ_emit As String
        Public Numero As String
        Public Serie As String
        Public NumeroSubstituta As String
        Public SerieSubstituta As String

    End Class

    ''' <summary>
    ''' As with Inutilizacao, the field names become the element names, so renaming a field changes
    ''' the XML produced.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("SubstituirDocumento")>
    Public Class SubstituirDocumento
        Public modelo, CNPJ_emit, nNF, serie As String
        Public nNFSubstituta, serieSubstituta As String
    End Class

End Namespace
