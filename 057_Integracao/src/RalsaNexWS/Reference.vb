' Calls two remote SOAP operations, inserir_sellin and inserir_sellout, each sending one record
' per call with fields such as establishment CNPJ, EAN, quantity and amounts, and reading back one
' string reply. Each operation has a blocking form and an event-based form. The blocking form
' hands the arguments to Invoke and casts the first reply element. The event-based form creates a
' callback once per operation, passes it to InvokeAsync, and the callback wraps the outcome in a
' typed args object whose Result rethrows any failure. The endpoint comes from application
' settings. Url and UseDefaultCredentials are shadowed so that credentials applied automatically
' for a localhost endpoint are withdrawn when the client moves to a remote one.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RalsaNexWS
    
    ''' <summary>
    ''' Client for the RalsaNexSoap binding. Each call posts a SOAP message to Url and either blocks
    ''' for the reply or finishes through the matching Completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="RalsaNexSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class RalsaNex
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Stays Nothing until the first inserir_sellinAsync call, then holds that one callback for
        ''' every later async sellin call.
        ''' </summary>
        Private inserir_sellinOperationCompleted As System.Threading.SendOrPostCallback
        
        Private inserir_selloutOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor applied default credentials on its own for a local
        ''' endpoint; the Url setter checks this before changing credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Me.Url goes through the shadowed setter below. A settings value that is not an
            ' absolute URI makes New Uri in IsLocalFileSystemWebService throw, so construction
            ' fails.
            Me.Url = My.MySettings.Default.Integracao_RalsaNexWS_RalsaNex
            ' A localhost endpoint on port 1024 or above gets default credentials, with the flag
            ' left False so a later switch to a remote Url can take them back. Any other endpoint
            ' sets the flag True, and the setter then leaves credentials alone.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are dropped only when all three hold: the old Url is local, nobody
                ' chose credentials, and the new Url is not local. Example: moving from localhost
                ' port 8080 to a remote host turns them off, while moving between two local ports
                ' keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the explicit flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even False, marks credentials as the caller's
        ''' choice, so later Url changes keep it.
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
        
        '''<remarks/>
        Public Event inserir_sellinCompleted As inserir_sellinCompletedEventHandler
        
        '''<remarks/>
        Public Event inserir_selloutCompleted As inserir_selloutCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/inserir_sellin", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function inserir_sellin(ByVal sToken As String, ByVal cnpj_estabelecimento As String, ByVal data_entrada As String, ByVal serie_nota As Integer, ByVal nro_nota As Long, ByVal cnpj_fornecedor As String, ByVal razao_social_fornecedor As String, ByVal ean As String, ByVal quantidade As Double, ByVal preco_bruto As Double, ByVal desconto As Double, ByVal preco_liquido As Double, ByVal descricao As String, ByVal reservado As String) As String
            ' The array order must match the parameter order of the SOAP method, because the
            ' values are serialized by position. The reply string is element 0, and a fault from
            ' the service surfaces here as an exception.
            Dim results() As Object = Me.Invoke("inserir_sellin", New Object() {sToken, cnpj_estabelecimento, data_entrada, serie_nota, nro_nota, cnpj_fornecedor, razao_social_fornecedor, ean, quantidade, preco_bruto, desconto, preco_liquido, descricao, reservado})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub inserir_sellinAsync(ByVal sToken As String, ByVal cnpj_estabelecimento As String, ByVal data_entrada As String, ByVal serie_nota As Integer, ByVal nro_nota As Long, ByVal cnpj_fornecedor As String, ByVal razao_social_fornecedor As String, ByVal ean As String, ByVal quantidade As Double, ByVal preco_bruto As Double, ByVal desconto As Double, ByVal preco_liquido As Double, ByVal descricao As String, ByVal reservado As String)
            ' Forwards with a Nothing user state, so the Completed handler cannot tell overlapping
            ' calls apart.
            Me.inserir_sellinAsync(sToken, cnpj_estabelecimento, data_entrada, serie_nota, nro_nota, cnpj_fornecedor, razao_social_fornecedor, ean, quantidade, preco_bruto, desconto, preco_liquido, descricao, reservado, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub inserir_sellinAsync(ByVal sToken As String, ByVal cnpj_estabelecimento As String, ByVal data_entrada As String, ByVal serie_nota As Integer, ByVal nro_nota As Long, ByVal cnpj_fornecedor As String, ByVal razao_social_fornecedor As String, ByVal ean As String, ByVal quantidade As Double, ByVal preco_bruto As Double, ByVal desconto As Double, ByVal preco_liquido As Double, ByVal descricao As String, ByVal reservado As String, ByVal userState As Object)
            ' Lazy creation means one delegate is shared by all async sellin calls on this
            ' instance.
            If (Me.inserir_sellinOperationCompleted Is Nothing) Then
                Me.inserir_sellinOperationCompleted = AddressOf Me.Oninserir_sellinOperationCompleted
            End If
            ' The userState given here comes back in the event args and is the key CancelAsync
            ' uses to cancel this call.
            Me.InvokeAsync("inserir_sellin", New Object() {sToken, cnpj_estabelecimento, data_entrada, serie_nota, nro_nota, cnpj_fornecedor, razao_social_fornecedor, ean, quantidade, preco_bruto, desconto, preco_liquido, descricao, reservado}, Me.inserir_sellinOperationCompleted, userState)
        End Sub
        
        Private Sub Oninserir_sellinOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the reply and any error are discarded without notice.
            ' inserir_sellinCompletedEvent is the hidden backing field Visual Basic creates for
            ' the event.
            If (Not (Me.inserir_sellinCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are copied into the args rather than thrown here, so a
                ' failure only shows up when the handler reads Result.
                RaiseEvent inserir_sellinCompleted(Me, New inserir_sellinCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/inserir_sellout", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function inserir_sellout(ByVal sToken As String, ByVal cnpj_estabelecimento As String, ByVal data_movimento As String, ByVal registro As Long, ByVal maquina As String, ByVal registro_item As Integer, ByVal ean As String, ByVal quantidade As Double, ByVal total_liquido As Double, ByVal estoque As Double, ByVal aliquota_nome As String, ByVal curva As String, ByVal vendedor As String, ByVal tipo As String, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal desconto As System.Nullable(Of Double), ByVal tipopgto As String, ByVal bandeiracartaopgto As String, ByVal cmv As Double, ByVal cpfcliente As String, ByVal fonecliente As String, ByVal emailcliente As String, ByVal enderecocliente As String, ByVal reservado As String) As String
            ' Same positional rule as inserir_sellin, here with 23 values. Of the numeric
            ' arguments, only desconto may be Nothing, and because of IsNullable it is sent as a
            ' nil element instead of being left out.
            Dim results() As Object = Me.Invoke("inserir_sellout", New Object() {sToken, cnpj_estabelecimento, data_movimento, registro, maquina, registro_item, ean, quantidade, total_liquido, estoque, aliquota_nome, curva, vendedor, tipo, desconto, tipopgto, bandeiracartaopgto, cmv, cpfcliente, fonecliente, emailcliente, enderecocliente, reservado})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub inserir_selloutAsync(ByVal sToken As String, ByVal cnpj_estabelecimento As String, ByVal data_movimento As String, ByVal registro As Long, ByVal maquina As String, ByVal registro_item As Integer, ByVal ean As String, ByVal quantidade As Double, ByVal total_liquido As Double, ByVal estoque As Double, ByVal aliquota_nome As String, ByVal curva As String, ByVal vendedor As String, ByVal tipo As String, ByVal desconto As System.Nullable(Of Double), ByVal tipopgto As String, ByVal bandeiracartaopgto As String, ByVal cmv As Double, ByVal cpfcliente As String, ByVal fonecliente As String, ByVal emailcliente As String, ByVal enderecocliente As String, ByVal reservado As String)
            ' As with sellin, this passes a Nothing user state, so overlapping calls share one
            ' identity.
            Me.inserir_selloutAsync(sToken, cnpj_estabelecimento, data_movimento, registro, maquina, registro_item, ean, quantidade, total_liquido, estoque, aliquota_nome, curva, vendedor, tipo, desconto, tipopgto, bandeiracartaopgto, cmv, cpfcliente, fonecliente, emailcliente, enderecocliente, reservado, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub inserir_selloutAsync(ByVal sToken As String, ByVal cnpj_estabelecimento As String, ByVal data_movimento As String, ByVal registro As Long, ByVal maquina As String, ByVal registro_item As Integer, ByVal ean As String, ByVal quantidade As Double, ByVal total_liquido As Double, ByVal estoque As Double, ByVal aliquota_nome As String, ByVal curva As String, ByVal vendedor As String, ByVal tipo As String, ByVal desconto As System.Nullable(Of Double), ByVal tipopgto As String, ByVal bandeiracartaopgto As String, ByVal cmv As Double, ByVal cpfcliente As String, ByVal fonecliente As String, ByVal emailcliente As String, ByVal enderecocliente As String, ByVal reservado As String, ByVal userState As Object)
            ' The sellout callback is created once and reused, separately from the sellin one.
            If (Me.inserir_selloutOperationCompleted Is Nothing) Then
                Me.inserir_selloutOperationCompleted = AddressOf Me.Oninserir_selloutOperationCompleted
            End If
            ' The completion is routed to Oninserir_selloutOperationCompleted with the caller's
            ' userState attached.
            Me.InvokeAsync("inserir_sellout", New Object() {sToken, cnpj_estabelecimento, data_movimento, registro, maquina, registro_item, ean, quantidade, total_liquido, estoque, aliquota_nome, curva, vendedor, tipo, desconto, tipopgto, bandeiracartaopgto, cmv, cpfcliente, fonecliente, emailcliente, enderecocliente, reservado}, Me.inserir_selloutOperationCompleted, userState)
        End Sub
        
        Private Sub Oninserir_selloutOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the outcome, including failures, is silently dropped.
            If (Not (Me.inserir_selloutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The result array, error, cancel flag and user state are passed through unchanged
                ' for the handler to inspect.
                RaiseEvent inserir_selloutCompleted(Me, New inserir_selloutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call started with the same userState; its handler then
            ' sees Cancelled set.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub inserir_sellinCompletedEventHandler(ByVal sender As Object, ByVal e As inserir_sellinCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class inserir_sellinCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The reply array from the invoke, with the operation's string at element 0; it may hold
        ''' nothing usable when the call failed or was cancelled.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before results is read: the stored error wrapped in a
                ' TargetInvocationException, or InvalidOperationException if the call was
                ' cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub inserir_selloutCompletedEventHandler(ByVal sender As Object, ByVal e As inserir_selloutCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class inserir_selloutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the sellout reply array, with the string reply at element 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Guards access the same way as the sellin args, so a failed or cancelled sellout
                ' throws instead of returning a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
