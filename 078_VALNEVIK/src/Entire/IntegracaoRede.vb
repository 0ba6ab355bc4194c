' Calls a remote SOAP integration service through WCF, exposing seven operations for owner, store,
' product, stock and sales data, each of which takes a user name, a password and one string
' payload and returns one string. The interface defines the service contract, and the client class
' carries it over a channel it gets from ClientBase. Every operation comes in two forms: a message
' form that hands a request object straight to the channel, and a string form that builds that
' request, calls the message form through the interface, and returns the result field from the
' reply Body.
Option Strict Off
Option Explicit On

Namespace Entire
    ''' <summary>
    ''' ConfigurationName is the contract name that an endpoint in the application's configuration
    ''' must give before the constructors that read configuration can find it, so renaming the
    ''' interface does not change that lookup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Entire.IIntegracaoRede")>
    Public Interface IIntegracaoRede

        ''' <summary>
        ''' Action and ReplyAction are the SOAP action values sent with the request and expected on
        ''' the reply, so each must match the service's values exactly or the call will not be
        ''' dispatched to the right operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IIntegracaoRede/integracaoProprietario", ReplyAction:="http://tempuri.org/IIntegracaoRede/integracaoProprietarioResponse")>
        Function integracaoProprietario(ByVal request As integracaoProprietarioRequest) As integracaoProprietarioResponse

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IIntegracaoRede/integracaoLoja", ReplyAction:="http://tempuri.org/IIntegracaoRede/integracaoLojaResponse")>
        Function integracaoLoja(ByVal request As integracaoLojaRequest) As integracaoLojaResponse

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IIntegracaoRede/integracaoProduto", ReplyAction:="http://tempuri.org/IIntegracaoRede/integracaoProdutoResponse")>
        Function integracaoProduto(ByVal request As integracaoProdutoRequest) As integracaoProdutoResponse

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IIntegracaoRede/integracaoEstoque", ReplyAction:="http://tempuri.org/IIntegracaoRede/integracaoEstoqueResponse")>
        Function integracaoEstoque(ByVal request As integracaoEstoqueRequest) As integracaoEstoqueResponse

        ''' <summary>
        ''' Unlike the other six operations, this request's body carries a store tax-registration
        ''' number (cnpjLoja) instead of an xml payload, as the string form of the client shows.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IIntegracaoRede/integracaoVenda", ReplyAction:="http://tempuri.org/IIntegracaoRede/integracaoVendaResponse")>
        Function integracaoVenda(ByVal request As integracaoVendaRequest) As integracaoVendaResponse

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IIntegracaoRede/integracaoConfirmaVenda", ReplyAction:="http://tempuri.org/IIntegracaoRede/integracaoConfirmaVendaResponse")>
        Function integracaoConfirmaVenda(ByVal request As integracaoConfirmaVendaRequest) As integracaoConfirmaVendaResponse

        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IIntegracaoRede/integracaoRetornoVenda", ReplyAction:="http://tempuri.org/IIntegracaoRede/integracaoRetornoVendaResponse")>
        Function integracaoRetornoVenda(ByVal request As integracaoRetornoVendaRequest) As integracaoRetornoVendaResponse
    End Interface

    ''' <summary>
    ''' ClientBase owns the channel and its lifetime, so a client should be closed or aborted when
    ''' done, and one that has faulted cannot be used for further calls.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Class IntegracaoRedeClient
        Inherits System.ServiceModel.ClientBase(Of VALNEVIK.Entire.IIntegracaoRede)
        Implements VALNEVIK.Entire.IIntegracaoRede

        ''' <summary>
        ''' With no arguments ClientBase looks in configuration for the endpoint whose contract is
        ''' Entire.IIntegracaoRede, and creating the client throws if there is no such endpoint or
        ''' more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Picks the configured endpoint by its name, which helps when more than one endpoint is
        ''' configured for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Reads binding and behaviours from the named endpoint but sends to the address given
        ''' here, which overrides the configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Same as the string form above, but the address is an EndpointAddress, which can also
        ''' carry identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Uses no configuration at all: the caller supplies the binding, the address and every
        ''' other setting in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Message form of each operation: it passes the request object unchanged to the channel,
        ''' so serialization, transport and faults are all left to WCF, and a failed call surfaces
        ''' as a WCF exception instead of a return value.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function integracaoProprietario(ByVal request As VALNEVIK.Entire.integracaoProprietarioRequest) As VALNEVIK.Entire.integracaoProprietarioResponse Implements VALNEVIK.Entire.IIntegracaoRede.integracaoProprietario
            Return MyBase.Channel.integracaoProprietario(request)
        End Function

        ''' <summary>
        ''' Wraps the three strings into a new request and body, sends them, and returns the single
        ''' string result; callers who only need strings use this form and never build message
        ''' objects.
        ''' </summary>
        Public Function integracaoProprietario(ByVal usuario As String, ByVal senha As String, ByVal xml As String) As String
            Dim inValue As VALNEVIK.Entire.integracaoProprietarioRequest = New VALNEVIK.Entire.integracaoProprietarioRequest()
            inValue.Body = New VALNEVIK.Entire.integracaoProprietarioRequestBody()
            inValue.Body.usuario = usuario
            inValue.Body.senha = senha
            inValue.Body.xml = xml
            ' The call goes through the interface so it runs the message-form method above, which
            ' keeps exactly one code path to the channel.
            Dim retVal As VALNEVIK.Entire.integracaoProprietarioResponse = CType(Me, VALNEVIK.Entire.IIntegracaoRede).integracaoProprietario(inValue)
            ' If the reply arrives without a Body, reading the result here throws a
            ' NullReferenceException instead of returning Nothing.
            Return retVal.Body.integracaoProprietarioResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function integracaoLoja(ByVal request As VALNEVIK.Entire.integracaoLojaRequest) As VALNEVIK.Entire.integracaoLojaResponse Implements VALNEVIK.Entire.IIntegracaoRede.integracaoLoja
            Return MyBase.Channel.integracaoLoja(request)
        End Function

        ''' <summary>
        ''' Follows the same build, send and unwrap steps as the owner call, using the store request
        ''' and response types.
        ''' </summary>
        Public Function integracaoLoja(ByVal usuario As String, ByVal senha As String, ByVal xml As String) As String
            Dim inValue As VALNEVIK.Entire.integracaoLojaRequest = New VALNEVIK.Entire.integracaoLojaRequest()
            inValue.Body = New VALNEVIK.Entire.integracaoLojaRequestBody()
            inValue.Body.usuario = usuario
            inValue.Body.senha = senha
            inValue.Body.xml = xml
            Dim retVal As VALNEVIK.Entire.integracaoLojaResponse = CType(Me, VALNEVIK.Entire.IIntegracaoRede).integracaoLoja(inValue)
            Return retVal.Body.integracaoLojaResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function integracaoProduto(ByVal request As VALNEVIK.Entire.integracaoProdutoRequest) As VALNEVIK.Entire.integracaoProdutoResponse Implements VALNEVIK.Entire.IIntegracaoRede.integracaoProduto
            Return MyBase.Channel.integracaoProduto(request)
        End Function

        ''' <summary>
        ''' Same steps for the product operation: the three strings go into a new body, and only the
        ''' product result string comes back.
        ''' </summary>
        Public Function integracaoProduto(ByVal usuario As String, ByVal senha As String, ByVal xml As String) As String
            Dim inValue As VALNEVIK.Entire.integracaoProdutoRequest = New VALNEVIK.Entire.integracaoProdutoRequest()
            inValue.Body = New VALNEVIK.Entire.integracaoProdutoRequestBody()
            inValue.Body.usuario = usuario
            inValue.Body.senha = senha
            inValue.Body.xml = xml
            Dim retVal As VALNEVIK.Entire.integracaoProdutoResponse = CType(Me, VALNEVIK.Entire.IIntegracaoRede).integracaoProduto(inValue)
            Return retVal.Body.integracaoProdutoResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function integracaoEstoque(ByVal request As VALNEVIK.Entire.integracaoEstoqueRequest) As VALNEVIK.Entire.integracaoEstoqueResponse Implements VALNEVIK.Entire.IIntegracaoRede.integracaoEstoque
            Return MyBase.Channel.integracaoEstoque(request)
        End Function

        ''' <summary>
        ''' Same steps for the stock operation; the xml argument is passed on unchanged, so any
        ''' checking of its contents happens on the service side.
        ''' </summary>
        Public Function integracaoEstoque(ByVal usuario As String, ByVal senha As String, ByVal xml As String) As String
            Dim inValue As VALNEVIK.Entire.integracaoEstoqueRequest = New VALNEVIK.Entire.integracaoEstoqueRequest()
            inValue.Body = New VALNEVIK.Entire.integracaoEstoqueRequestBody()
            inValue.Body.usuario = usuario
            inValue.Body.senha = senha
            inValue.Body.xml = xml
            Dim retVal As VALNEVIK.Entire.integracaoEstoqueResponse = CType(Me, VALNEVIK.Entire.IIntegracaoRede).integracaoEstoque(inValue)
            Return retVal.Body.integracaoEstoqueResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function integracaoVenda(ByVal request As VALNEVIK.Entire.integracaoVendaRequest) As VALNEVIK.Entire.integracaoVendaResponse Implements VALNEVIK.Entire.IIntegracaoRede.integracaoVenda
            Return MyBase.Channel.integracaoVenda(request)
        End Function

        ''' <summary>
        ''' The third argument fills cnpjLoja instead of xml, so a caller that gives a payload here
        ''' sends it as the store number.
        ''' </summary>
        Public Function integracaoVenda(ByVal usuario As String, ByVal senha As String, ByVal cnpjLoja As String) As String
            Dim inValue As VALNEVIK.Entire.integracaoVendaRequest = New VALNEVIK.Entire.integracaoVendaRequest()
            inValue.Body = New VALNEVIK.Entire.integracaoVendaRequestBody()
            inValue.Body.usuario = usuario
            inValue.Body.senha = senha
            inValue.Body.cnpjLoja = cnpjLoja
            ' Dispatches through the interface like the other string forms, so the message-form
            ' method is the one place where the channel is called.
            Dim retVal As VALNEVIK.Entire.integracaoVendaResponse = CType(Me, VALNEVIK.Entire.IIntegracaoRede).integracaoVenda(inValue)
            Return retVal.Body.integracaoVendaResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function integracaoConfirmaVenda(ByVal request As VALNEVIK.Entire.integracaoConfirmaVendaRequest) As VALNEVIK.Entire.integracaoConfirmaVendaResponse Implements VALNEVIK.Entire.IIntegracaoRede.integracaoConfirmaVenda
            Return MyBase.Channel.integracaoConfirmaVenda(request)
        End Function

        ''' <summary>
        ''' Same steps for the sale confirmation operation, whose request body carries usuario,
        ''' senha and xml like most of the other operations.
        ''' </summary>
        Public Function integracaoConfirmaVenda(ByVal usuario As String, ByVal senha As String, ByVal xml As String) As String
            Dim inValue As VALNEVIK.Entire.integracaoConfirmaVendaRequest = New VALNEVIK.Entire.integracaoConfirmaVendaRequest()
            inValue.Body = New VALNEVIK.Entire.integracaoConfirmaVendaRequestBody()
            inValue.Body.usuario = usuario
            inValue.Body.senha = senha
            inValue.Body.xml = xml
            Dim retVal As VALNEVIK.Entire.integracaoConfirmaVendaResponse = CType(Me, VALNEVIK.Entire.IIntegracaoRede).integracaoConfirmaVenda(inValue)
            Return retVal.Body.integracaoConfirmaVendaResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function integracaoRetornoVenda(ByVal request As VALNEVIK.Entire.integracaoRetornoVendaRequest) As VALNEVIK.Entire.integracaoRetornoVendaResponse Implements VALNEVIK.Entire.IIntegracaoRede.integracaoRetornoVenda
            Return MyBase.Channel.integracaoRetornoVenda(request)
        End Function

        ''' <summary>
        ''' Last operation, for sale returns; it repeats the build, send and unwrap steps, and it
        ''' also throws if the reply has no Body.
        ''' </summary>
        Public Function integracaoRetornoVenda(ByVal usuario As String, ByVal senha As String, ByVal xml As String) As String
            Dim inValue As VALNEVIK.Entire.integracaoRetornoVendaRequest = New VALNEVIK.Entire.integracaoRetornoVendaRequest()
            inValue.Body = New VALNEVIK.Entire.integracaoRetornoVendaRequestBody()
            inValue.Body.usuario = usuario
            inValue.Body.senha = senha
            inValue.Body.xml = xml
            Dim retVal As VALNEVIK.Entire.integracaoRetornoVendaResponse = CType(Me, VALNEVIK.Entire.IIntegracaoRede).integracaoRetornoVenda(inValue)
            Return retVal.Body.integracaoRetornoVendaResult
        End Function
    End Class
End Namespace
