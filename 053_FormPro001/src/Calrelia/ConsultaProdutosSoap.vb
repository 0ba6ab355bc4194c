' Declares the WCF service contract for a SOAP product-query service whose four operations each
' take and return plain strings, so any XML travels as text; ConsultaProdutosSoapClient implements
' it by forwarding each call.
Option Strict Off
Option Explicit On


Namespace Calrelia
''' <summary>
''' ConfigurationName must match the contract named by the client endpoint in configuration, or the
''' client's configuration-based constructors find no endpoint.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Calrelia.ConsultaProdutosSoap")>  _
Public Interface ConsultaProdutosSoap
    
    ''' <summary>
    ''' Each Action is sent as the SOAP action header; ReplyAction "*" accepts replies with any
    ''' action.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MetodoConsultaProduto", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function MetodoConsultaProduto(ByVal chave As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MetodoConsultaProdutoXML", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function MetodoConsultaProdutoXML(ByVal xml As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/EnviaRecebeDados", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function EnviaRecebeDados(ByVal nomeServico As String, ByVal dados As String) As String
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Produtos", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function Produtos(ByVal xml As String) As String
End Interface
End Namespace
