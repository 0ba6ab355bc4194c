' Calls a remote SOAP service. The WSVRalraro class offers six operations, each as a blocking call
' and as an event-based asynchronous call. The str* classes hold the request and response data
' that XmlSerializer writes to and reads from XML in namespace "WSVRalraro". A blocking method
' passes its arguments to Invoke and casts the first element of the returned array. An async
' method starts InvokeAsync with a callback kept per operation; that callback wraps the raw
' results in a typed CompletedEventArgs and raises the matching event. The endpoint comes from
' application settings, and Url and UseDefaultCredentials share a flag that decides when default
' credentials are turned off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Senha
    
    ''' <summary>
    ''' Each operation below maps to SOAP action "WSVRalraro/&lt;name&gt;" with document/literal
    ''' wrapped parameters, so method names, parameter names and their order must match what the
    ''' service expects. Any blocking call waits on the network and can throw from Invoke.
    ''' Concurrent async calls on one instance need distinct userState objects if CancelAsync is to
    ''' tell them apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WSVRalraroSoap", [Namespace]:="WSVRalraro")>  _
    Public Class WSVRalraro
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback delegates for the async paths stay Nothing until the first async call of that
        ''' operation creates them. From then on the same delegate is reused for every later call on
        ''' this instance.
        ''' </summary>
        Private ConectarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetornaSenhaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SenForcOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SenForcDelOperationCompleted As System.Threading.SendOrPostCallback
        
        Private srvPediuSenhasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private srvRetCfgBaseOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor's own localhost choice of default credentials stands.
        ''' It turns true once anyone assigns UseDefaultCredentials through this class, or when the
        ''' initial endpoint is not local. While it is true, later Url changes leave the credentials
        ''' alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' This goes through the shadowed Url setter below, not straight to the base, so its
            ' credential check also runs here.
            Me.Url = Global.Almevik.My.MySettings.Default.Senha
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigning through the shadowed property sets the flag to true as a side effect.
                ' The next line must come after it to put the flag back to false, marking the
                ' choice as automatic rather than the caller's.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint counts as an explicit credential decision, so a
                ' later move to another URL never clears UseDefaultCredentials on its own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can undo the automatic localhost
        ''' credentials. Code that holds this object through a SoapHttpClientProtocol reference
        ''' reaches the base property and skips that logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes the base property directly, so the flag stays false. A later
                    ' return to localhost does not switch default credentials back on.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that any assignment, even repeating the current value, marks the credential
        ''' choice as explicit and stops Url from changing it afterwards.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each event fires only for calls started through the matching ...Async method; blocking
        ''' calls return their result directly and raise nothing.
        ''' </summary>
        Public Event ConectarCompleted As ConectarCompletedEventHandler
        
        Public Event RetornaSenhaCompleted As RetornaSenhaCompletedEventHandler
        
        Public Event SenForcCompleted As SenForcCompletedEventHandler
        
        Public Event SenForcDelCompleted As SenForcDelCompletedEventHandler
        
        Public Event srvPediuSenhasCompleted As srvPediuSenhasCompletedEventHandler
        
        Public Event srvRetCfgBaseCompleted As srvRetCfgBaseCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("WSVRalraro/Conectar", RequestNamespace:="WSVRalraro", ResponseNamespace:="WSVRalraro", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Conectar(ByVal ttUSU As strLogin) As strRetorno
            ' Invoke serializes the arguments in array order into the wrapped request and returns
            ' the response parts as an object array. A SOAP fault from the server comes back as a
            ' SoapException thrown here.
            Dim results() As Object = Me.Invoke("Conectar", New Object() {ttUSU})
            ' The single return part is at index 0. If the response element is empty, CType of
            ' Nothing yields Nothing rather than throwing.
            Return CType(results(0),strRetorno)
        End Function
        
        Public Overloads Sub ConectarAsync(ByVal ttUSU As strLogin)
            ' This overload passes Nothing as userState, so callers using it cannot tell
            ' overlapping Conectar calls apart in the event handler.
            Me.ConectarAsync(ttUSU, Nothing)
        End Sub
        
        Public Overloads Sub ConectarAsync(ByVal ttUSU As strLogin, ByVal userState As Object)
            ' The delegate is created lazily and cached in the field declared above, so repeated
            ' async calls do not allocate a new callback each time.
            If (Me.ConectarOperationCompleted Is Nothing) Then
                Me.ConectarOperationCompleted = AddressOf Me.OnConectarOperationCompleted
            End If
            ' The call returns at once. When the request finishes, the protocol invokes the cached
            ' callback with an InvokeCompletedEventArgs, through the synchronization context
            ' captured at start, so in a UI app the event arrives on the starting thread.
            Me.InvokeAsync("Conectar", New Object() {ttUSU}, Me.ConectarOperationCompleted, userState)
        End Sub
        
        Private Sub OnConectarOperationCompleted(ByVal arg As Object)
            ' ConectarCompletedEvent is the backing delegate Visual Basic creates for the event.
            ' It is Nothing when no handler is attached, and the results are then dropped without
            ' building event args.
            If (Not (Me.ConectarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, error and cancel flag are all forwarded even on failure. The typed
                ' Result property, not this method, decides whether to throw.
                RaiseEvent ConectarCompleted(Me, New ConectarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("WSVRalraro/RetornaSenha", RequestNamespace:="WSVRalraro", ResponseNamespace:="WSVRalraro", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornaSenha(ByVal ttUSU As strLogin, ByVal ttPAR As strParametros) As strSenha
            ' The login goes first and the parameter block second, matching the wrapped request
            ' element order.
            Dim results() As Object = Me.Invoke("RetornaSenha", New Object() {ttUSU, ttPAR})
            ' The response is a strSenha whose nested ttRET carries a strRetorno alongside its own
            ' string fields.
            Return CType(results(0),strSenha)
        End Function
        
        Public Overloads Sub RetornaSenhaAsync(ByVal ttUSU As strLogin, ByVal ttPAR As strParametros)
            ' This overload passes Nothing as userState, the same way as the Conectar overload.
            Me.RetornaSenhaAsync(ttUSU, ttPAR, Nothing)
        End Sub
        
        Public Overloads Sub RetornaSenhaAsync(ByVal ttUSU As strLogin, ByVal ttPAR As strParametros, ByVal userState As Object)
            If (Me.RetornaSenhaOperationCompleted Is Nothing) Then
                Me.RetornaSenhaOperationCompleted = AddressOf Me.OnRetornaSenhaOperationCompleted
            End If
            ' It uses the same two-argument array as the blocking RetornaSenha, so both paths send
            ' identical requests.
            Me.InvokeAsync("RetornaSenha", New Object() {ttUSU, ttPAR}, Me.RetornaSenhaOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornaSenhaOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornaSenhaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' RetornaSenhaCompletedEventArgs exposes the result typed as strSenha.
                RaiseEvent RetornaSenhaCompleted(Me, New RetornaSenhaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("WSVRalraro/SenForc", RequestNamespace:="WSVRalraro", ResponseNamespace:="WSVRalraro", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SenForc(ByVal ttUSU As strLogin, ByVal ttPAR As strForcada) As strRetorno
            ' SenForc sends a strForcada instead of strParametros and gets back a bare strRetorno
            ' with no other payload.
            Dim results() As Object = Me.Invoke("SenForc", New Object() {ttUSU, ttPAR})
            Return CType(results(0),strRetorno)
        End Function
        
        Public Overloads Sub SenForcAsync(ByVal ttUSU As strLogin, ByVal ttPAR As strForcada)
            Me.SenForcAsync(ttUSU, ttPAR, Nothing)
        End Sub
        
        Public Overloads Sub SenForcAsync(ByVal ttUSU As strLogin, ByVal ttPAR As strForcada, ByVal userState As Object)
            If (Me.SenForcOperationCompleted Is Nothing) Then
                Me.SenForcOperationCompleted = AddressOf Me.OnSenForcOperationCompleted
            End If
            ' The completion callback is kept separately from the SenForcDel one, so concurrent
            ' SenForc and SenForcDel calls raise their own events.
            Me.InvokeAsync("SenForc", New Object() {ttUSU, ttPAR}, Me.SenForcOperationCompleted, userState)
        End Sub
        
        Private Sub OnSenForcOperationCompleted(ByVal arg As Object)
            If (Not (Me.SenForcCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SenForcCompleted(Me, New SenForcCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("WSVRalraro/SenForcDel", RequestNamespace:="WSVRalraro", ResponseNamespace:="WSVRalraro", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SenForcDel(ByVal ttUSU As strLogin, ByVal ttPAR As strForcada) As strRetorno
            ' SenForcDel has the same argument and result types as SenForc; only the SOAP action
            ' and element name differ, so mixing the two up compiles silently.
            Dim results() As Object = Me.Invoke("SenForcDel", New Object() {ttUSU, ttPAR})
            Return CType(results(0),strRetorno)
        End Function
        
        Public Overloads Sub SenForcDelAsync(ByVal ttUSU As strLogin, ByVal ttPAR As strForcada)
            Me.SenForcDelAsync(ttUSU, ttPAR, Nothing)
        End Sub
        
        Public Overloads Sub SenForcDelAsync(ByVal ttUSU As strLogin, ByVal ttPAR As strForcada, ByVal userState As Object)
            If (Me.SenForcDelOperationCompleted Is Nothing) Then
                Me.SenForcDelOperationCompleted = AddressOf Me.OnSenForcDelOperationCompleted
            End If
            ' It follows the same lazy-callback pattern as SenForcAsync above, with its own cached
            ' delegate field.
            Me.InvokeAsync("SenForcDel", New Object() {ttUSU, ttPAR}, Me.SenForcDelOperationCompleted, userState)
        End Sub
        
        Private Sub OnSenForcDelOperationCompleted(ByVal arg As Object)
            If (Not (Me.SenForcDelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SenForcDelCompleted(Me, New SenForcDelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("WSVRalraro/srvPediuSenhas", RequestNamespace:="WSVRalraro", ResponseNamespace:="WSVRalraro", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function srvPediuSenhas(ByVal ttUSU As strLogin) As System.Data.DataSet
            ' This is the only operation whose result is a DataSet. XmlSerializer rebuilds it from
            ' the schema and rows in the response, so its tables and columns depend entirely on
            ' what the server sends.
            Dim results() As Object = Me.Invoke("srvPediuSenhas", New Object() {ttUSU})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub srvPediuSenhasAsync(ByVal ttUSU As strLogin)
            Me.srvPediuSenhasAsync(ttUSU, Nothing)
        End Sub
        
        Public Overloads Sub srvPediuSenhasAsync(ByVal ttUSU As strLogin, ByVal userState As Object)
            If (Me.srvPediuSenhasOperationCompleted Is Nothing) Then
                Me.srvPediuSenhasOperationCompleted = AddressOf Me.OnsrvPediuSenhasOperationCompleted
            End If
            ' Only the login is sent, just as in the blocking srvPediuSenhas.
            Me.InvokeAsync("srvPediuSenhas", New Object() {ttUSU}, Me.srvPediuSenhasOperationCompleted, userState)
        End Sub
        
        Private Sub OnsrvPediuSenhasOperationCompleted(ByVal arg As Object)
            If (Not (Me.srvPediuSenhasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent srvPediuSenhasCompleted(Me, New srvPediuSenhasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("WSVRalraro/srvRetCfgBase", RequestNamespace:="WSVRalraro", ResponseNamespace:="WSVRalraro", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function srvRetCfgBase(ByVal ttUSU As strLogin) As strCfgBD
            ' The result is a strCfgBD, whose ttRET holds the call outcome next to its string
            ' fields.
            Dim results() As Object = Me.Invoke("srvRetCfgBase", New Object() {ttUSU})
            Return CType(results(0),strCfgBD)
        End Function
        
        Public Overloads Sub srvRetCfgBaseAsync(ByVal ttUSU As strLogin)
            Me.srvRetCfgBaseAsync(ttUSU, Nothing)
        End Sub
        
        Public Overloads Sub srvRetCfgBaseAsync(ByVal ttUSU As strLogin, ByVal userState As Object)
            If (Me.srvRetCfgBaseOperationCompleted Is Nothing) Then
                Me.srvRetCfgBaseOperationCompleted = AddressOf Me.OnsrvRetCfgBaseOperationCompleted
            End If
            ' This uses the same one-argument array as the blocking srvRetCfgBase.
            Me.InvokeAsync("srvRetCfgBase", New Object() {ttUSU}, Me.srvRetCfgBaseOperationCompleted, userState)
        End Sub
        
        Private Sub OnsrvRetCfgBaseOperationCompleted(ByVal arg As Object)
            If (Not (Me.srvRetCfgBaseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent srvRetCfgBaseCompleted(Me, New srvRetCfgBaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels only the pending async operation started with this same userState. Its
        ''' completion event then reports Cancelled, and reading Result throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URL whose host is "localhost" in any letter case and
        ''' whose port is 1024 or higher. Nothing, or a reference to String.Empty, returns False
        ''' before parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. A bad
            ' endpoint set through Url therefore fails here, before the base property is assigned.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' XmlSerializer maps each property name to an element of the same name in namespace
    ''' "WSVRalraro". Renaming a property changes the wire format and the server will not recognise
    ''' it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="WSVRalraro")>  _
    Public Class strLogin
        
        ''' <summary>
        ''' Serialized as element sUsuario. A Nothing value leaves the element out of the request
        ''' entirely rather than sending an empty one.
        ''' </summary>
        Private sUsuarioField As String
        
        ''' <summary>
        ''' Carried as plain text inside the SOAP body; this class does no encoding of its own.
        ''' </summary>
        Private sSenhaField As String
        
        Public Property sUsuario() As String
            Get
                Return Me.sUsuarioField
            End Get
            Set
                Me.sUsuarioField = value
            End Set
        End Property
        
        Public Property sSenha() As String
            Get
                Return Me.sSenhaField
            End Get
            Set
                Me.sSenhaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="WSVRalraro")>  _
    Public Class strCfgBD
        
        ''' <summary>
        ''' Nested outcome record serialized as a child element ttRET of type strRetorno. It is
        ''' Nothing if the server omits it, so callers reading ttRET.sCodRET must check it first.
        ''' </summary>
        Private ttRETField As strRetorno
        
        Private sHostField As String
        
        Private sUserField As String
        
        ''' <summary>
        ''' Received as plain text from the response and held as an ordinary string for as long as
        ''' the object lives.
        ''' </summary>
        Private sPassField As String
        
        Private sBancoField As String
        
        ''' <summary>
        ''' All properties here are plain get/set pairs with no validation. XmlSerializer fills them
        ''' through these setters when it reads the response.
        ''' </summary>
        Public Property ttRET() As strRetorno
            Get
                Return Me.ttRETField
            End Get
            Set
                Me.ttRETField = value
            End Set
        End Property
        
        Public Property sHost() As String
            Get
                Return Me.sHostField
            End Get
            Set
                Me.sHostField = value
            End Set
        End Property
        
        Public Property sUser() As String
            Get
                Return Me.sUserField
            End Get
            Set
                Me.sUserField = value
            End Set
        End Property
        
        Public Property sPass() As String
            Get
                Return Me.sPassField
            End Get
            Set
                Me.sPassField = value
            End Set
        End Property
        
        Public Property sBanco() As String
            Get
                Return Me.sBancoField
            End Get
            Set
                Me.sBancoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="WSVRalraro")>  _
    Public Class strRetorno
        
        ''' <summary>
        ''' All three fields are strings, so any code values arrive as text; comparisons on them are
        ''' string comparisons, not numeric ones.
        ''' </summary>
        Private sCodRETField As String
        
        Private sCodErroField As String
        
        Private sMsgErroField As String
        
        ''' <summary>
        ''' Each property maps to an element of the same name, and an absent element leaves the
        ''' property Nothing.
        ''' </summary>
        Public Property sCodRET() As String
            Get
                Return Me.sCodRETField
            End Get
            Set
                Me.sCodRETField = value
            End Set
        End Property
        
        Public Property sCodErro() As String
            Get
                Return Me.sCodErroField
            End Get
            Set
                Me.sCodErroField = value
            End Set
        End Property
        
        Public Property sMsgErro() As String
            Get
                Return Me.sMsgErroField
            End Get
            Set
                Me.sMsgErroField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="WSVRalraro")>  _
    Public Class strForcada
        
        ''' <summary>
        ''' Used as the second argument of both SenForc and SenForcDel, so one instance can be
        ''' filled once and passed to either call.
        ''' </summary>
        Private sContratoField As String
        
        Private sContratoEField As String
        
        Private sCNPJCPFField As String
        
        ''' <summary>
        ''' With no validation, any length or format reaches the server unchanged.
        ''' </summary>
        Public Property sContrato() As String
            Get
                Return Me.sContratoField
            End Get
            Set
                Me.sContratoField = value
            End Set
        End Property
        
        Public Property sContratoE() As String
            Get
                Return Me.sContratoEField
            End Get
            Set
                Me.sContratoEField = value
            End Set
        End Property
        
        Public Property sCNPJCPF() As String
            Get
                Return Me.sCNPJCPFField
            End Get
            Set
                Me.sCNPJCPFField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="WSVRalraro")>  _
    Public Class strSenha
        
        ''' <summary>
        ''' Response payload of RetornaSenha. Besides the ttRET outcome it holds six string fields,
        ''' each filled only when the matching element is present in the response.
        ''' </summary>
        Private ttRETField As strRetorno
        
        Private sSenhaGeradaField As String
        
        Private sControleGeradoField As String
        
        Private sMatriculaGeradaField As String
        
        Private sMatriculaBaseField As String
        
        Private sSenForcadaField As String
        
        Private sContratoField As String
        
        ''' <summary>
        ''' This is a separate strRetorno instance from any returned by other calls; nothing here
        ''' links it to earlier results.
        ''' </summary>
        Public Property ttRET() As strRetorno
            Get
                Return Me.ttRETField
            End Get
            Set
                Me.ttRETField = value
            End Set
        End Property
        
        Public Property sSenhaGerada() As String
            Get
                Return Me.sSenhaGeradaField
            End Get
            Set
                Me.sSenhaGeradaField = value
            End Set
        End Property
        
        Public Property sControleGerado() As String
            Get
                Return Me.sControleGeradoField
            End Get
            Set
                Me.sControleGeradoField = value
            End Set
        End Property
        
        Public Property sMatriculaGerada() As String
            Get
                Return Me.sMatriculaGeradaField
            End Get
            Set
                Me.sMatriculaGeradaField = value
            End Set
        End Property
        
        Public Property sMatriculaBase() As String
            Get
                Return Me.sMatriculaBaseField
            End Get
            Set
                Me.sMatriculaBaseField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The name suggests a link with the strForcada calls, but this class only stores the value
        ''' and ties it to nothing.
        ''' </summary>
        Public Property sSenForcada() As String
            Get
                Return Me.sSenForcadaField
            End Get
            Set
                Me.sSenForcadaField = value
            End Set
        End Property
        
        Public Property sContrato() As String
            Get
                Return Me.sContratoField
            End Get
            Set
                Me.sContratoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="WSVRalraro")>  _
    Public Class strParametros
        
        ''' <summary>
        ''' Second argument of RetornaSenha. Every member except iIdUsuRev is a string, and a string
        ''' left as Nothing is left out of the request by XmlSerializer.
        ''' </summary>
        Private sContratoField As String
        
        Private sFantasiaField As String
        
        Private sRazaoSocialField As String
        
        Private sCNPJCPFField As String
        
        Private sCodigoField As String
        
        Private sEnderecoField As String
        
        Private sBairroField As String
        
        Private sCidadeField As String
        
        Private sEstadoField As String
        
        Private sCEPField As String
        
        Private sTelefoneField As String
        
        Private sInscriField As String
        
        Private sProprietField As String
        
        Private sVersaoField As String
        
        Private sEcfField As String
        
        Private sProjetoField As String
        
        Private sPediuWEBField As String
        
        ''' <summary>
        ''' As an Integer, this value type is always serialized. An instance whose property was
        ''' never set sends 0 rather than omitting the element.
        ''' </summary>
        Private iIdUsuRevField As Integer
        
        Public Property sContrato() As String
            Get
                Return Me.sContratoField
            End Get
            Set
                Me.sContratoField = value
            End Set
        End Property
        
        Public Property sFantasia() As String
            Get
                Return Me.sFantasiaField
            End Get
            Set
                Me.sFantasiaField = value
            End Set
        End Property
        
        Public Property sRazaoSocial() As String
            Get
                Return Me.sRazaoSocialField
            End Get
            Set
                Me.sRazaoSocialField = value
            End Set
        End Property
        
        Public Property sCNPJCPF() As String
            Get
                Return Me.sCNPJCPFField
            End Get
            Set
                Me.sCNPJCPFField = value
            End Set
        End Property
        
        Public Property sCodigo() As String
            Get
                Return Me.sCodigoField
            End Get
            Set
                Me.sCodigoField = value
            End Set
        End Property
        
        Public Property sEndereco() As String
            Get
                Return Me.sEnderecoField
            End Get
            Set
                Me.sEnderecoField = value
            End Set
        End Property
        
        Public Property sBairro() As String
            Get
                Return Me.sBairroField
            End Get
            Set
                Me.sBairroField = value
            End Set
        End Property
        
        Public Property sCidade() As String
            Get
                Return Me.sCidadeField
            End Get
            Set
                Me.sCidadeField = value
            End Set
        End Property
        
        Public Property sEstado() As String
            Get
                Return Me.sEstadoField
            End Get
            Set
                Me.sEstadoField = value
            End Set
        End Property
        
        Public Property sCEP() As String
            Get
                Return Me.sCEPField
            End Get
            Set
                Me.sCEPField = value
            End Set
        End Property
        
        Public Property sTelefone() As String
            Get
                Return Me.sTelefoneField
            End Get
            Set
                Me.sTelefoneField = value
            End Set
        End Property
        
        Public Property sInscri() As String
            Get
                Return Me.sInscriField
            End Get
            Set
                Me.sInscriField = value
            End Set
        End Property
        
        Public Property sPropriet() As String
            Get
                Return Me.sProprietField
            End Get
            Set
                Me.sProprietField = value
            End Set
        End Property
        
        Public Property sVersao() As String
            Get
                Return Me.sVersaoField
            End Get
            Set
                Me.sVersaoField = value
            End Set
        End Property
        
        Public Property sEcf() As String
            Get
                Return Me.sEcfField
            End Get
            Set
                Me.sEcfField = value
            End Set
        End Property
        
        Public Property sProjeto() As String
            Get
                Return Me.sProjetoField
            End Get
            Set
                Me.sProjetoField = value
            End Set
        End Property
        
        Public Property sPediuWEB() As String
            Get
                Return Me.sPediuWEBField
            End Get
            Set
                Me.sPediuWEBField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain accessor with no range check, so negative values are sent as they are.
        ''' </summary>
        Public Property iIdUsuRev() As Integer
            Get
                Return Me.iIdUsuRevField
            End Get
            Set
                Me.iIdUsuRevField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for ConectarCompleted. The sender passed in by
    ''' OnConectarOperationCompleted is the WSVRalraro instance that made the call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub ConectarCompletedEventHandler(ByVal sender As Object, ByVal e As ConectarCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConectarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response parts from InvokeCompletedEventArgs, held as they are. Index 0 holds the
        ''' return value when the call succeeded.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, namely the completion callback, can build these
        ''' args. Error and cancel state go to the AsyncCompletedEventArgs base, which exposes them
        ''' as Error and Cancelled.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As strRetorno
            Get
                ' Throws before the cast if the call failed or was cancelled. A failure surfaces
                ' as a TargetInvocationException wrapping Error, and a cancellation as an
                ' InvalidOperationException, so check e.Error or e.Cancelled first to avoid
                ' exceptions in handlers.
                Me.RaiseExceptionIfNecessary
                ' This runs only after a successful call and reads the same index-0 part the
                ' blocking Conectar returns.
                Return CType(Me.results(0),strRetorno)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub RetornaSenhaCompletedEventHandler(ByVal sender As Object, ByVal e As RetornaSenhaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetornaSenhaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' It has the same shape as the Conectar args; only the type of Result differs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As strSenha
            Get
                ' The same rule applies here: reading Result on a failed or cancelled call throws
                ' instead of returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),strSenha)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub SenForcCompletedEventHandler(ByVal sender As Object, ByVal e As SenForcCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SenForcCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Built by OnSenForcOperationCompleted with the unchanged results array from the protocol.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As strRetorno
            Get
                ' This checks for failure or cancellation before the cast, like the other args
                ' classes.
                Me.RaiseExceptionIfNecessary
                ' The result is a bare strRetorno, the same type the blocking SenForc returns.
                Return CType(Me.results(0),strRetorno)
            End Get
        End Property
    End Class
End Namespace
