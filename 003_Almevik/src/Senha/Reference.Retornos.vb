' Defines the handler signatures and completion argument objects for three remote service
' operations that finish asynchronously. A caller subscribes a handler of the matching delegate
' type. When a call ends, an argument object is built from the untyped results array together with
' any error, the cancellation flag and the caller's user state. Reading Result first rethrows the
' stored failure or reports cancellation, and only then casts the first array element to that
' operation's return type.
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
    ''' Handler for completion of SenForcDel; e.Result yields a strRetorno.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub SenForcDelCompletedEventHandler(ByVal sender As Object, ByVal e As SenForcDelCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for completion of srvPediuSenhas; e.Result yields a DataSet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub srvPediuSenhasCompletedEventHandler(ByVal sender As Object, ByVal e As srvPediuSenhasCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for completion of srvRetCfgBase; e.Result yields a strCfgBD.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0")>  _
    Public Delegate Sub srvRetCfgBaseCompletedEventHandler(ByVal sender As Object, ByVal e As srvRetCfgBaseCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SenForcDelCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the call's raw return values; only index 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only this assembly builds these; the base class keeps error, cancellation and
        ''' user state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As strRetorno
            Get
                ' Throws if Error is set or the call was cancelled, so a failed call's results are
                ' never cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),strRetorno)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class srvPediuSenhasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Check Error and Cancelled before reading this, since reading it after a failure throws.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1055.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class srvRetCfgBaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As strCfgBD
            Get
                Me.RaiseExceptionIfNecessary
                ' The array must hold at least one item after a successful call, or this indexing
                ' fails.
                Return CType(Me.results(0),strCfgBD)
            End Get
        End Property
    End Class
End Namespace
