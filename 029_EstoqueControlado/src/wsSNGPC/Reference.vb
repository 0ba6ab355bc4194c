Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace wsSNGPC

    ''' <summary>
    ''' SOAP client of the Anvisa SNGPC service, with the three operations Gerar_XML calls: send a
    ''' zipped SNGPC file, ask for a sent file's validation, check a pharmacist's login. Each answer is
    ''' the service's text. The address is the part's setting, so it can point at another host.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"),
     WebServiceBindingAttribute(Name:="sngpcSoap", [Namespace]:="urn:sngpc")>
    Public Class sngpc
        Inherits SoapHttpClientProtocol

        Public Sub New()
            MyBase.New
            Me.Url = Global.Estoque_Controlado.My.MySettings.Default.Estoque_Controlado_wsSNGPC_sngpc
        End Sub

        <SoapDocumentMethodAttribute("urn:sngpc/EnviaArquivoSNGPC", RequestNamespace:="urn:sngpc", ResponseNamespace:="urn:sngpc", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function EnviaArquivoSNGPC(ByVal email As String, ByVal senha As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal arquivo() As Byte, ByVal hashIdentificacao As String) As String
            Return CType(Me.Invoke("EnviaArquivoSNGPC", New Object() {email, senha, arquivo, hashIdentificacao})(0), String)
        End Function

        <SoapDocumentMethodAttribute("urn:sngpc/ConsultaDadosArquivoSNGPC", RequestNamespace:="urn:sngpc", ResponseNamespace:="urn:sngpc", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function ConsultaDadosArquivoSNGPC(ByVal email As String, ByVal senha As String, ByVal cnpj As String, ByVal hashIdentificacao As String) As String
            Return CType(Me.Invoke("ConsultaDadosArquivoSNGPC", New Object() {email, senha, cnpj, hashIdentificacao})(0), String)
        End Function

        <SoapDocumentMethodAttribute("urn:sngpc/ValidarUsuario", RequestNamespace:="urn:sngpc", ResponseNamespace:="urn:sngpc", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function ValidarUsuario(ByVal email As String, ByVal senha As String) As String
            Return CType(Me.Invoke("ValidarUsuario", New Object() {email, senha})(0), String)
        End Function

    End Class

End Namespace
