' Defines the message objects exchanged with a SOAP-encoded web service under the
' urn:bean.service.ultracard.ultramax.com.br namespace, plus the argument objects that deliver the
' results of asynchronous calls. Each request and response class is a plain holder: every property
' reads and writes one private backing field with no validation, and all six inherit
' BaseConversationData. XmlSerializer maps them to SOAP-encoded XML through the SoapType and
' SoapElement attributes, so members marked IsNullable are written as nil elements when unset,
' while plain Integer and Boolean members always carry a value. Each CompletedEventArgs class
' receives an Object array of results with any exception and the cancel flag. Its Result property
' rethrows a failure or cancellation before casting the first element to the matching response
' type. Option Strict Off lets implicit narrowing conversions and late binding compile anywhere in
' the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsUltraCardV2
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Partial Public Class ConsultaAutorizacaoRequest
        Inherits BaseConversationData
        
        ''' <summary>
        ''' Company code filter held as Long?, so an unset value (HasValue False) goes out as a nil
        ''' element and stays distinguishable on the wire from a real code of 0.
        ''' </summary>
        Private codigoEmpresaField As System.Nullable(Of Long)
        
        ''' <summary>
        ''' Upper bound of the date range; both bounds are independently nullable, so a request may
        ''' carry one, both or neither, and nothing in this class checks that dataInicial precedes
        ''' dataFinal.
        ''' </summary>
        Private dataFinalField As System.Nullable(Of Date)
        
        Private dataInicialField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Like codigoEmpresa, kept nullable so that an omitted registration number is not confused
        ''' with 0.
        ''' </summary>
        Private matriculaField As System.Nullable(Of Long)
        
        ''' <summary>
        ''' Authorization and note numbers are Strings, not numbers, so leading zeros and non-digit
        ''' characters pass through untouched; Nothing is written as nil, while an empty string is
        ''' written as an empty element.
        ''' </summary>
        Private numeroAutorizacaoField As String
        
        Private numeroNotaField As String
        
        ''' <summary>
        ''' IsNullable marks the element as nillable, which is what makes an unset value appear as
        ''' xsi:nil instead of a default.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigoEmpresa() As System.Nullable(Of Long)
            Get
                Return Me.codigoEmpresaField
            End Get
            Set
                ' Accepts any Long, including negatives and 0, exactly as given; no range check
                ' happens before serialization.
                Me.codigoEmpresaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dataFinal() As System.Nullable(Of Date)
            Get
                Return Me.dataFinalField
            End Get
            Set
                Me.dataFinalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dataInicial() As System.Nullable(Of Date)
            Get
                Return Me.dataInicialField
            End Get
            Set
                Me.dataInicialField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property matricula() As System.Nullable(Of Long)
            Get
                Return Me.matriculaField
            End Get
            Set
                Me.matriculaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property numeroAutorizacao() As String
            Get
                Return Me.numeroAutorizacaoField
            End Get
            Set
                Me.numeroAutorizacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property numeroNota() As String
            Get
                Return Me.numeroNotaField
            End Get
            Set
                Me.numeroNotaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Partial Public Class ConsultarTabelaGruposProdutoResponse
        Inherits BaseConversationData
        
        ''' <summary>
        ''' Product groups returned by the table query; a nil element deserializes to Nothing, so
        ''' callers must test for Nothing before iterating, while an empty table arrives as a
        ''' zero-length array.
        ''' </summary>
        Private gruposProdutoField() As GrupoProduto
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property gruposProduto() As GrupoProduto()
            Get
                Return Me.gruposProdutoField
            End Get
            Set
                ' The setter keeps the caller's array reference itself, so later changes to that
                ' array's elements show through this property.
                Me.gruposProdutoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Partial Public Class AutorizacaoResponseV2
        Inherits BaseConversationData
        
        Private nsuPreAutorizacaoField As String
        
        ''' <summary>
        ''' Plain Boolean without a SoapElement attribute: it is always serialized under its
        ''' property name, and a response that never sets it reads False.
        ''' </summary>
        Private pedirSenhaField As Boolean
        
        ''' <summary>
        ''' Uses the same ProdutoV2 element type as AutorizacaoRequestV2.produtos, so product
        ''' entries can be moved between request and response without conversion.
        ''' </summary>
        Private produtosField() As ProdutoV2
        
        ''' <summary>
        ''' Integer? rather than Integer, so a missing version is sent as nil instead of 0.
        ''' </summary>
        Private versaoField As System.Nullable(Of Integer)
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nsuPreAutorizacao() As String
            Get
                Return Me.nsuPreAutorizacaoField
            End Get
            Set
                Me.nsuPreAutorizacaoField = value
            End Set
        End Property
        
        Public Property pedirSenha() As Boolean
            Get
                Return Me.pedirSenhaField
            End Get
            Set
                Me.pedirSenhaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property produtos() As ProdutoV2()
            Get
                Return Me.produtosField
            End Get
            Set
                Me.produtosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property versao() As System.Nullable(Of Integer)
            Get
                Return Me.versaoField
            End Get
            Set
                Me.versaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Partial Public Class AutorizacaoRequestV2
        Inherits BaseConversationData
        
        Private codigoClienteField As String
        
        ''' <summary>
        ''' Non-nullable Integer: a caller that never assigns it still sends 0, so 0 cannot be told
        ''' apart from unset.
        ''' </summary>
        Private codigoDependenteField As Integer
        
        ''' <summary>
        ''' Same rule as codigoDependente; the default 0 is always transmitted.
        ''' </summary>
        Private codigoSubsidioField As Integer
        
        Private conselhoPrescritorField As String
        
        ''' <summary>
        ''' Date? so a request without a prescription date carries a nil element rather than
        ''' Date.MinValue.
        ''' </summary>
        Private dataReceitaField As System.Nullable(Of Date)
        
        Private estadoConselhoPrescritorField As String
        
        ''' <summary>
        ''' Held as Integer, so a register written as "00123" is sent as 123, and any value above
        ''' 2,147,483,647 cannot be stored here at all.
        ''' </summary>
        Private numeroRegistroPrescritorField As Integer
        
        Private produtosField() As ProdutoV2
        
        ''' <summary>
        ''' Defaults to False and is always serialized, so leaving it unset is the same as sending
        ''' False.
        ''' </summary>
        Private vendaEntregaField As Boolean
        
        ''' <summary>
        ''' Version number, nullable like AutorizacaoResponseV2.versao, so both sides can leave it
        ''' out with nil.
        ''' </summary>
        Private versaoField As System.Nullable(Of Integer)
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property codigoCliente() As String
            Get
                Return Me.codigoClienteField
            End Get
            Set
                Me.codigoClienteField = value
            End Set
        End Property
        
        Public Property codigoDependente() As Integer
            Get
                Return Me.codigoDependenteField
            End Get
            Set
                Me.codigoDependenteField = value
            End Set
        End Property
        
        Public Property codigoSubsidio() As Integer
            Get
                Return Me.codigoSubsidioField
            End Get
            Set
                Me.codigoSubsidioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property conselhoPrescritor() As String
            Get
                Return Me.conselhoPrescritorField
            End Get
            Set
                Me.conselhoPrescritorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property dataReceita() As System.Nullable(Of Date)
            Get
                Return Me.dataReceitaField
            End Get
            Set
                Me.dataReceitaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property estadoConselhoPrescritor() As String
            Get
                Return Me.estadoConselhoPrescritorField
            End Get
            Set
                Me.estadoConselhoPrescritorField = value
            End Set
        End Property
        
        Public Property numeroRegistroPrescritor() As Integer
            Get
                Return Me.numeroRegistroPrescritorField
            End Get
            Set
                Me.numeroRegistroPrescritorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing is written as nil and a zero-length array as an empty array element; the two
        ''' reach the service differently.
        ''' </summary>
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property produtos() As ProdutoV2()
            Get
                Return Me.produtosField
            End Get
            Set
                Me.produtosField = value
            End Set
        End Property
        
        Public Property vendaEntrega() As Boolean
            Get
                Return Me.vendaEntregaField
            End Get
            Set
                Me.vendaEntregaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property versao() As System.Nullable(Of Integer)
            Get
                Return Me.versaoField
            End Get
            Set
                Me.versaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Partial Public Class EncerrarTransacaoResponse
        Inherits BaseConversationData
        
        ''' <summary>
        ''' String identifier returned when a transaction is closed; its type matches the request's
        ''' nsuAutorizacao field, so it can be passed on without conversion.
        ''' </summary>
        Private nsuAutorizacaoField As String
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nsuAutorizacao() As String
            Get
                Return Me.nsuAutorizacaoField
            End Get
            Set
                Me.nsuAutorizacaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1087.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.SoapTypeAttribute([Namespace]:="urn:bean.service.ultracard.ultramax.com.br")>  _
    Partial Public Class EncerrarTransacaoRequestV2
        Inherits BaseConversationData
        
        ''' <summary>
        ''' Always sent; a caller that skips setting it reports False.
        ''' </summary>
        Private impressoComSucessoField As Boolean
        
        Private nsuAutorizacaoField As String
        
        ''' <summary>
        ''' Stored and serialized exactly as assigned; this class applies no transformation or
        ''' length check to it.
        ''' </summary>
        Private senhaClienteField As String
        
        Public Property impressoComSucesso() As Boolean
            Get
                Return Me.impressoComSucessoField
            End Get
            Set
                Me.impressoComSucessoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property nsuAutorizacao() As String
            Get
                Return Me.nsuAutorizacaoField
            End Get
            Set
                Me.nsuAutorizacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.SoapElementAttribute(IsNullable:=true)>  _
        Public Property senhaCliente() As String
            Get
                Return Me.senhaClienteField
            End Get
            Set
                Me.senhaClienteField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarEncerrarTransacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Return values handed over on completion; only index 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build one; the base constructor keeps
        ''' exception, cancelled and userState and exposes them as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference without copying; a Nothing array does no harm here and
            ' only matters once Result is read after a successful call.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As EncerrarTransacaoResponse
            Get
                ' Must run before the cast: it throws TargetInvocationException wrapping Error
                ' when an error was recorded, or InvalidOperationException when Cancelled is True,
                ' so a failed call never reaches results(0).
                Me.RaiseExceptionIfNecessary
                ' If results(0) is Nothing, Result returns Nothing; an element of another type
                ' throws InvalidCastException, and a zero-length array throws
                ' IndexOutOfRangeException.
                Return CType(Me.results(0),EncerrarTransacaoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarSolicitarAutorizacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-slot layout as the other completion classes: element 0 carries the response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Not cached: every read repeats the exception check and the cast, so two reads on a
        ''' failed call throw twice.
        ''' </summary>
        Public ReadOnly Property Result() As AutorizacaoResponseV2
            Get
                Me.RaiseExceptionIfNecessary
                ' With Cancelled True, reading Result throws InvalidOperationException even when
                ' results(0) holds a complete AutorizacaoResponseV2.
                Return CType(Me.results(0),AutorizacaoResponseV2)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarConsultarTabelaGruposProdutoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array itself, so replacing results(0) later in that array changes
            ' what Result returns.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ConsultarTabelaGruposProdutoResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast accepts a ConsultarTabelaGruposProdutoResponse or any subclass;
                ' anything else throws InvalidCastException.
                Return CType(Me.results(0),ConsultarTabelaGruposProdutoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarConsultarAutorizacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed as ConsultaAutorizacaoResponse, a class not declared in this file; only that type
        ''' or a subclass passes the cast below.
        ''' </summary>
        Public ReadOnly Property Result() As ConsultaAutorizacaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' When Error holds an exception, the TargetInvocationException thrown first
                ' carries it as InnerException, so inspect that for the real cause.
                Return CType(Me.results(0),ConsultaAutorizacaoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarConfirmarVendaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Result surfaces a ConfirmarVendaResponseV2, declared elsewhere in the namespace; the
        ''' event args add no logic beyond the check and cast.
        ''' </summary>
        Public ReadOnly Property Result() As ConfirmarVendaResponseV2
            Get
                Me.RaiseExceptionIfNecessary
                ' Only results(0) is read; any further elements in the array are ignored.
                Return CType(Me.results(0),ConfirmarVendaResponseV2)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarConsultarClienteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns ConsultaClienteResponse, declared elsewhere; read Error or Cancelled first to
        ''' avoid the exception thrown by this getter.
        ''' </summary>
        Public ReadOnly Property Result() As ConsultaClienteResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast is a plain CType on Object, so a Nothing element passes through and
                ' yields Nothing rather than throwing.
                Return CType(Me.results(0),ConsultaClienteResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarCancelarTransacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns CancelarTransacaoResponse; a cancelled asynchronous call makes this getter throw
        ''' InvalidOperationException.
        ''' </summary>
        Public ReadOnly Property Result() As CancelarTransacaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' As in the other completion classes, a failed call throws before this line runs,
                ' so a results array of Nothing is not indexed on that path.
                Return CType(Me.results(0),CancelarTransacaoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class executarConsultarTabelaConveniosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns ConsultarTabelaConveniosResponse after the same failure and cancellation check
        ''' as the other completion classes.
        ''' </summary>
        Public ReadOnly Property Result() As ConsultarTabelaConveniosResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' A zero-length results array would throw IndexOutOfRangeException here, because
                ' index 0 is read without a length check.
                Return CType(Me.results(0),ConsultarTabelaConveniosResponse)
            End Get
        End Property
    End Class
    
End Namespace
