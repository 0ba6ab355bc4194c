' A SOAP client over SoapHttpClientProtocol that exposes eight remote operations, each in three
' forms: a blocking call through Invoke, a pair of async overloads through InvokeAsync, and a
' private handler that turns the base completion into a typed event. The constructor reads the
' endpoint from application settings. The shadowed Url and UseDefaultCredentials properties share
' one flag, so that default credentials switched on for a localhost endpoint are dropped when the
' URL moves elsewhere. To get an async result, a caller subscribes to the matching Completed event
' before starting the call, and can pass a userState that CancelAsync later uses to target that
' call.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsUltraCardV2
    
    ''' <summary>
    ''' The SoapInclude list registers every type the RPC-encoded serializer must know in advance,
    ''' so instances of these types can be written and read inside the messages. The binding name
    ''' and namespace tie the class to one WSDL binding, and any new or derived message type has to
    ''' be added here before it can be sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AutorizadorV2WSSoapBinding", [Namespace]:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS"),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(Convenio)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(Subsidio)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(RegistroCliente)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(Dependente)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(Autorizacao)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(GrupoProduto)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(ProdutoV2)),  _
     System.Xml.Serialization.SoapIncludeAttribute(GetType(BaseConversationData))>  _
    Public Class AutorizadorV2WSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field holds the callback for one operation. It stays Nothing
        ''' until that operation's first async call creates it, and from then on it is reused by
        ''' every later async call of the same operation.
        ''' </summary>
        Private executarEncerrarTransacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private executarSolicitarAutorizacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private executarConsultarTabelaGruposProdutoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private executarConsultarAutorizacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private executarConfirmarVendaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private executarConsultarClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private executarCancelarTransacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private executarConsultarTabelaConveniosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Set to False only by the constructor when it turns default credentials on for a
        ''' localhost URL. Any assignment through the shadowed UseDefaultCredentials setter sets it
        ''' to True, and so does a non-local initial URL. The Url setter reads it to decide whether
        ''' the implicit credentials may be dropped.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The assignment goes through the shadowed Url setter. That setter checks the previous
            ' base URL first, and when that is empty or Nothing the check returns False, so the
            ' value is simply stored.
            Me.Url = Global.PBM.My.MySettings.Default.PBM_Popular_ServicoSolicitacaoWSService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed setter, which sets the flag to True, so the next
                ' line must come after it to mark these credentials as implicit.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL counts as an explicit choice, so later URL changes
                ' never clear UseDefaultCredentials on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property only when the object is used through this class's type.
        ''' Code holding a SoapHttpClientProtocol reference reaches the base Url directly and skips
        ''' the credential rule below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped only when three things hold: the old URL is
                ' local, the credentials were enabled implicitly, and the new URL is not local.
                ' For example, after starting at localhost:8080, setting a remote host turns them
                ' off, while moving to another local port keeps them. AndAlso stops evaluating as
                ' soon as a condition fails, so the new value is parsed as a Uri only when the
                ' first two conditions hold. Only in that case can a malformed value throw
                ' UriFormatException before anything is stored.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used instead of Me so the flag stays False and the change still
                    ' counts as implicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Whatever the value, any set through this class marks the choice as explicit, so
                ' later Url changes leave it alone.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' The Completed events are raised by the private handlers after an async call finishes.
        ''' Each handler tests the event's implicit backing field, the event name plus Event, so
        ''' that no args object is built when nobody has subscribed.
        ''' </summary>
        Public Event executarEncerrarTransacaoCompleted As executarEncerrarTransacaoCompletedEventHandler
        
        Public Event executarSolicitarAutorizacaoCompleted As executarSolicitarAutorizacaoCompletedEventHandler
        
        Public Event executarConsultarTabelaGruposProdutoCompleted As executarConsultarTabelaGruposProdutoCompletedEventHandler
        
        Public Event executarConsultarAutorizacaoCompleted As executarConsultarAutorizacaoCompletedEventHandler
        
        Public Event executarConfirmarVendaCompleted As executarConfirmarVendaCompletedEventHandler
        
        Public Event executarConsultarClienteCompleted As executarConsultarClienteCompletedEventHandler
        
        Public Event executarCancelarTransacaoCompleted As executarCancelarTransacaoCompletedEventHandler
        
        Public Event executarConsultarTabelaConveniosCompleted As executarConsultarTabelaConveniosCompletedEventHandler
        
        ''' <summary>
        ''' The empty action string sends an empty SOAPAction. The request and response use
        ''' different namespaces, and the return value is read from the element named in
        ''' SoapElementAttribute. These must match what the service's binding expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarEncerrarTransacao(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal encerrarTransacao As EncerrarTransacaoRequestV2) As <System.Xml.Serialization.SoapElementAttribute("executarEncerrarTransacaoReturn")> EncerrarTransacaoResponse
            ' Invoke serializes the arguments in the order of the object array, which must match
            ' the remote operation's parameter order. Element 0 of the returned array is the
            ' operation's return value, and a SOAP fault comes back from Invoke as a SoapException
            ' instead.
            Dim results((2) - 1) As Object
            results = Me.Invoke("executarEncerrarTransacao", New Object() {estabelecimento, encerrarTransacao})
            Return CType(results(0),EncerrarTransacaoResponse)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState, so the call cannot be singled out later by
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub executarEncerrarTransacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal encerrarTransacao As EncerrarTransacaoRequestV2)
            Me.executarEncerrarTransacaoAsync(estabelecimento, encerrarTransacao, Nothing)
        End Sub
        
        Public Overloads Sub executarEncerrarTransacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal encerrarTransacao As EncerrarTransacaoRequestV2, ByVal userState As Object)
            ' The delegate is created once and cached, so repeated async calls share one callback
            ' instead of allocating a new one each time.
            If (Me.executarEncerrarTransacaoOperationCompleted Is Nothing) Then
                Me.executarEncerrarTransacaoOperationCompleted = AddressOf Me.OnexecutarEncerrarTransacaoOperationCompleted
            End If
            ' The call returns at once. When the request ends, whether it succeeded, failed or was
            ' cancelled, the base class calls the cached callback with an
            ' InvokeCompletedEventArgs.
            Me.InvokeAsync("executarEncerrarTransacao", New Object() {estabelecimento, encerrarTransacao}, Me.executarEncerrarTransacaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs built by the base class. Its Results, Error,
        ''' Cancelled and UserState values are copied into the operation-specific args, so
        ''' subscribers must check Error and Cancelled before reading the result.
        ''' </summary>
        Private Sub OnexecutarEncerrarTransacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarEncerrarTransacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarEncerrarTransacaoCompleted(Me, New executarEncerrarTransacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Requests an authorization. It follows the same Invoke pattern, and its response type is
        ''' AutorizacaoResponseV2 rather than a plain response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarSolicitarAutorizacao(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal autorizacao As AutorizacaoRequestV2) As <System.Xml.Serialization.SoapElementAttribute("executarSolicitarAutorizacaoReturn")> AutorizacaoResponseV2
            Dim results((2) - 1) As Object
            results = Me.Invoke("executarSolicitarAutorizacao", New Object() {estabelecimento, autorizacao})
            ' CType throws InvalidCastException if the deserialized value is of another type. A
            ' missing return element comes back as Nothing.
            Return CType(results(0),AutorizacaoResponseV2)
        End Function
        
        Public Overloads Sub executarSolicitarAutorizacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal autorizacao As AutorizacaoRequestV2)
            Me.executarSolicitarAutorizacaoAsync(estabelecimento, autorizacao, Nothing)
        End Sub
        
        ''' <summary>
        ''' It goes through the same lazy callback and InvokeAsync path, using the field and handler
        ''' of this operation only.
        ''' </summary>
        Public Overloads Sub executarSolicitarAutorizacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal autorizacao As AutorizacaoRequestV2, ByVal userState As Object)
            If (Me.executarSolicitarAutorizacaoOperationCompleted Is Nothing) Then
                Me.executarSolicitarAutorizacaoOperationCompleted = AddressOf Me.OnexecutarSolicitarAutorizacaoOperationCompleted
            End If
            Me.InvokeAsync("executarSolicitarAutorizacao", New Object() {estabelecimento, autorizacao}, Me.executarSolicitarAutorizacaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs only through the callback created in the Async overload above. Nothing is
        ''' raised when the event has no subscribers.
        ''' </summary>
        Private Sub OnexecutarSolicitarAutorizacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarSolicitarAutorizacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarSolicitarAutorizacaoCompleted(Me, New executarSolicitarAutorizacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' It takes only the establishment identification, so the argument array and result array
        ''' each have one element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarConsultarTabelaGruposProduto(ByVal estabelecimento As IdentificacaoEstabelecimento) As <System.Xml.Serialization.SoapElementAttribute("executarConsultarTabelaGruposProdutoReturn")> ConsultarTabelaGruposProdutoResponse
            Dim results((1) - 1) As Object
            results = Me.Invoke("executarConsultarTabelaGruposProduto", New Object() {estabelecimento})
            Return CType(results(0),ConsultarTabelaGruposProdutoResponse)
        End Function
        
        Public Overloads Sub executarConsultarTabelaGruposProdutoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento)
            Me.executarConsultarTabelaGruposProdutoAsync(estabelecimento, Nothing)
        End Sub
        
        ''' <summary>
        ''' The one-element array passed here must match the single-parameter signature of the
        ''' blocking version.
        ''' </summary>
        Public Overloads Sub executarConsultarTabelaGruposProdutoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal userState As Object)
            If (Me.executarConsultarTabelaGruposProdutoOperationCompleted Is Nothing) Then
                Me.executarConsultarTabelaGruposProdutoOperationCompleted = AddressOf Me.OnexecutarConsultarTabelaGruposProdutoOperationCompleted
            End If
            Me.InvokeAsync("executarConsultarTabelaGruposProduto", New Object() {estabelecimento}, Me.executarConsultarTabelaGruposProdutoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' It wraps the base completion data in the operation's own args type before raising the
        ''' event.
        ''' </summary>
        Private Sub OnexecutarConsultarTabelaGruposProdutoOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarConsultarTabelaGruposProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarConsultarTabelaGruposProdutoCompleted(Me, New executarConsultarTabelaGruposProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Queries an authorization. The arguments are sent in the order establishment, then the
        ''' query request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarConsultarAutorizacao(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal consultaAutorizacao As ConsultaAutorizacaoRequest) As <System.Xml.Serialization.SoapElementAttribute("executarConsultarAutorizacaoReturn")> ConsultaAutorizacaoResponse
            Dim results((2) - 1) As Object
            results = Me.Invoke("executarConsultarAutorizacao", New Object() {estabelecimento, consultaAutorizacao})
            Return CType(results(0),ConsultaAutorizacaoResponse)
        End Function
        
        Public Overloads Sub executarConsultarAutorizacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal consultaAutorizacao As ConsultaAutorizacaoRequest)
            Me.executarConsultarAutorizacaoAsync(estabelecimento, consultaAutorizacao, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState passed here comes back unchanged in the event args, so callers can match a
        ''' completion to the call that started it.
        ''' </summary>
        Public Overloads Sub executarConsultarAutorizacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal consultaAutorizacao As ConsultaAutorizacaoRequest, ByVal userState As Object)
            If (Me.executarConsultarAutorizacaoOperationCompleted Is Nothing) Then
                Me.executarConsultarAutorizacaoOperationCompleted = AddressOf Me.OnexecutarConsultarAutorizacaoOperationCompleted
            End If
            Me.InvokeAsync("executarConsultarAutorizacao", New Object() {estabelecimento, consultaAutorizacao}, Me.executarConsultarAutorizacaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Like the other handlers, it casts arg without a check, because the base class always
        ''' supplies InvokeCompletedEventArgs to this callback.
        ''' </summary>
        Private Sub OnexecutarConsultarAutorizacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarConsultarAutorizacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarConsultarAutorizacaoCompleted(Me, New executarConsultarAutorizacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Confirms a sale with a V2 request and receives a V2 response, both of which must be
        ''' registered types the serializer knows.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarConfirmarVenda(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal confirmarVenda As ConfirmarVendaRequestV2) As <System.Xml.Serialization.SoapElementAttribute("executarConfirmarVendaReturn")> ConfirmarVendaResponseV2
            Dim results((2) - 1) As Object
            results = Me.Invoke("executarConfirmarVenda", New Object() {estabelecimento, confirmarVenda})
            Return CType(results(0),ConfirmarVendaResponseV2)
        End Function
        
        Public Overloads Sub executarConfirmarVendaAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal confirmarVenda As ConfirmarVendaRequestV2)
            Me.executarConfirmarVendaAsync(estabelecimento, confirmarVenda, Nothing)
        End Sub
        
        ''' <summary>
        ''' Each operation has its own cached callback and event, so completions of different
        ''' operations never reach each other's subscribers.
        ''' </summary>
        Public Overloads Sub executarConfirmarVendaAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal confirmarVenda As ConfirmarVendaRequestV2, ByVal userState As Object)
            If (Me.executarConfirmarVendaOperationCompleted Is Nothing) Then
                Me.executarConfirmarVendaOperationCompleted = AddressOf Me.OnexecutarConfirmarVendaOperationCompleted
            End If
            Me.InvokeAsync("executarConfirmarVenda", New Object() {estabelecimento, confirmarVenda}, Me.executarConfirmarVendaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The copied Results array keeps the return value at index 0, the same position the
        ''' blocking version reads.
        ''' </summary>
        Private Sub OnexecutarConfirmarVendaOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarConfirmarVendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarConfirmarVendaCompleted(Me, New executarConfirmarVendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up a customer. It has the same two-parameter shape as the other request
        ''' operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarConsultarCliente(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal consultaCliente As ConsultaClienteRequest) As <System.Xml.Serialization.SoapElementAttribute("executarConsultarClienteReturn")> ConsultaClienteResponse
            Dim results((2) - 1) As Object
            results = Me.Invoke("executarConsultarCliente", New Object() {estabelecimento, consultaCliente})
            Return CType(results(0),ConsultaClienteResponse)
        End Function
        
        Public Overloads Sub executarConsultarClienteAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal consultaCliente As ConsultaClienteRequest)
            Me.executarConsultarClienteAsync(estabelecimento, consultaCliente, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starting this async call without a subscriber to the matching event is allowed, but the
        ''' outcome, including any error, is then lost.
        ''' </summary>
        Public Overloads Sub executarConsultarClienteAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal consultaCliente As ConsultaClienteRequest, ByVal userState As Object)
            If (Me.executarConsultarClienteOperationCompleted Is Nothing) Then
                Me.executarConsultarClienteOperationCompleted = AddressOf Me.OnexecutarConsultarClienteOperationCompleted
            End If
            Me.InvokeAsync("executarConsultarCliente", New Object() {estabelecimento, consultaCliente}, Me.executarConsultarClienteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The event is raised only after the cast succeeds and the args are built.
        ''' </summary>
        Private Sub OnexecutarConsultarClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarConsultarClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarConsultarClienteCompleted(Me, New executarConsultarClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels a transaction on the service side. This is unrelated to CancelAsync, which only
        ''' stops a pending local async call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarCancelarTransacao(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal cancelarTransacao As CancelarTransacaoRequest) As <System.Xml.Serialization.SoapElementAttribute("executarCancelarTransacaoReturn")> CancelarTransacaoResponse
            Dim results((2) - 1) As Object
            results = Me.Invoke("executarCancelarTransacao", New Object() {estabelecimento, cancelarTransacao})
            Return CType(results(0),CancelarTransacaoResponse)
        End Function
        
        Public Overloads Sub executarCancelarTransacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal cancelarTransacao As CancelarTransacaoRequest)
            Me.executarCancelarTransacaoAsync(estabelecimento, cancelarTransacao, Nothing)
        End Sub
        
        ''' <summary>
        ''' The server-side cancellation request is itself sent asynchronously here and reports
        ''' through its own event.
        ''' </summary>
        Public Overloads Sub executarCancelarTransacaoAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal cancelarTransacao As CancelarTransacaoRequest, ByVal userState As Object)
            If (Me.executarCancelarTransacaoOperationCompleted Is Nothing) Then
                Me.executarCancelarTransacaoOperationCompleted = AddressOf Me.OnexecutarCancelarTransacaoOperationCompleted
            End If
            Me.InvokeAsync("executarCancelarTransacao", New Object() {estabelecimento, cancelarTransacao}, Me.executarCancelarTransacaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' A call stopped locally through CancelAsync still reaches this handler, with Cancelled
        ''' set to True.
        ''' </summary>
        Private Sub OnexecutarCancelarTransacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarCancelarTransacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarCancelarTransacaoCompleted(Me, New executarCancelarTransacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Reads the table of agreements and needs only the establishment identification.
        ''' </summary>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("", RequestNamespace:="http://autorizadorws.ultracard.ultramax.com.br", ResponseNamespace:="http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS")>  _
        Public Function executarConsultarTabelaConvenios(ByVal estabelecimento As IdentificacaoEstabelecimento) As <System.Xml.Serialization.SoapElementAttribute("executarConsultarTabelaConveniosReturn")> ConsultarTabelaConveniosResponse
            Dim results((1) - 1) As Object
            results = Me.Invoke("executarConsultarTabelaConvenios", New Object() {estabelecimento})
            Return CType(results(0),ConsultarTabelaConveniosResponse)
        End Function
        
        Public Overloads Sub executarConsultarTabelaConveniosAsync(ByVal estabelecimento As IdentificacaoEstabelecimento)
            Me.executarConsultarTabelaConveniosAsync(estabelecimento, Nothing)
        End Sub
        
        ''' <summary>
        ''' It follows the same lazy-callback pattern as the other single-parameter operation.
        ''' </summary>
        Public Overloads Sub executarConsultarTabelaConveniosAsync(ByVal estabelecimento As IdentificacaoEstabelecimento, ByVal userState As Object)
            If (Me.executarConsultarTabelaConveniosOperationCompleted Is Nothing) Then
                Me.executarConsultarTabelaConveniosOperationCompleted = AddressOf Me.OnexecutarConsultarTabelaConveniosOperationCompleted
            End If
            Me.InvokeAsync("executarConsultarTabelaConvenios", New Object() {estabelecimento}, Me.executarConsultarTabelaConveniosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This is the last per-operation handler, and its shape matches the seven above it.
        ''' </summary>
        Private Sub OnexecutarConsultarTabelaConveniosOperationCompleted(ByVal arg As Object)
            If (Not (Me.executarConsultarTabelaConveniosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent executarConsultarTabelaConveniosCompleted(Me, New executarConsultarTabelaConveniosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes the userState through to the base class, which cancels the pending async call
        ''' started with that same userState object. The completion event then fires with Cancelled
        ''' set to True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' The URL counts as local only when its host is localhost and its port is 1024 or higher.
        ''' The constructor and the Url setter use this test to decide when default credentials are
        ''' turned on or dropped.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL returns False before any Uri is built, so the first assignment from
            ' the constructor never tries to parse an unset base URL.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes this constructor throw UriFormatException,
            ' which reaches whoever assigned the URL.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
