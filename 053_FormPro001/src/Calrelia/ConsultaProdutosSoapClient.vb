' Implements the product-query contract as a WCF client proxy. The constructors pick the endpoint
' either from configuration or from an explicit binding and address. Every operation passes its
' arguments unchanged to the base class's channel and returns the reply string.
' MetodoConsultaProdutoXML alone clears the thread's synchronization context around its call and
' restores it afterwards; the other three call the channel directly.
Option Strict Off
Option Explicit On

Namespace Calrelia
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Partial Public Class ConsultaProdutosSoapClient
    Inherits System.ServiceModel.ClientBase(Of Global.FormPro001.Calrelia.ConsultaProdutosSoap)
    Implements Global.FormPro001.Calrelia.ConsultaProdutosSoap
    
    ''' <summary>
    ''' Uses the single client endpoint in configuration whose contract is
    ''' Calrelia.ConsultaProdutosSoap, and fails if there is none or more than one.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration file, because the caller supplies the binding and address directly.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    Public Function MetodoConsultaProduto(ByVal chave As String) As String Implements Global.FormPro001.Calrelia.ConsultaProdutosSoap.MetodoConsultaProduto
        Return MyBase.Channel.MetodoConsultaProduto(chave)
    End Function
    
    Public Function MetodoConsultaProdutoXML(ByVal xml As String) As String Implements Global.FormPro001.Calrelia.ConsultaProdutosSoap.MetodoConsultaProdutoXML
        ' Mono's WCF client hands parts of its work back to the current synchronization context,
        ' which the screen's thread, blocked in this call, never runs.
        Dim oContexto As System.Threading.SynchronizationContext = System.Threading.SynchronizationContext.Current
        System.Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        ' The saved context is restored in Finally, so the screen's thread gets it back even when
        ' the call throws a fault or times out.
        Try
            Return MyBase.Channel.MetodoConsultaProdutoXML(xml)
        Finally
            System.Threading.SynchronizationContext.SetSynchronizationContext(oContexto)
        End Try
    End Function
    
    Public Function EnviaRecebeDados(ByVal nomeServico As String, ByVal dados As String) As String Implements Global.FormPro001.Calrelia.ConsultaProdutosSoap.EnviaRecebeDados
        Return MyBase.Channel.EnviaRecebeDados(nomeServico, dados)
    End Function
    
    Public Function Produtos(ByVal xml As String) As String Implements Global.FormPro001.Calrelia.ConsultaProdutosSoap.Produtos
        Return MyBase.Channel.Produtos(xml)
    End Function
End Class
End Namespace
