' Declares the callback signatures for the event-based asynchronous pattern of a
' System.Web.Services SOAP client, with one delegate per executar operation. Each delegate
' receives the sender and an event-args type dedicated to that operation. A handler with the
' matching signature reads the outcome of the finished asynchronous call from that args object.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wsUltraCardV2
    
    ''' <summary>
    ''' Each args type is specific to one operation, so a handler written for one delegate cannot be
    ''' attached where another is expected, even though all share the sender-plus-args shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarCancelarTransacaoCompletedEventHandler(ByVal sender As Object, ByVal e As executarCancelarTransacaoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarConfirmarVendaCompletedEventHandler(ByVal sender As Object, ByVal e As executarConfirmarVendaCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarConsultarAutorizacaoCompletedEventHandler(ByVal sender As Object, ByVal e As executarConsultarAutorizacaoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarConsultarClienteCompletedEventHandler(ByVal sender As Object, ByVal e As executarConsultarClienteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarConsultarTabelaConveniosCompletedEventHandler(ByVal sender As Object, ByVal e As executarConsultarTabelaConveniosCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarConsultarTabelaGruposProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As executarConsultarTabelaGruposProdutoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarEncerrarTransacaoCompletedEventHandler(ByVal sender As Object, ByVal e As executarEncerrarTransacaoCompletedEventArgs)
    
    ''' <summary>
    ''' As with the others, sender is typed Object, so a handler must cast it before using it as
    ''' anything more specific.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1087.0")>  _
    Public Delegate Sub executarSolicitarAutorizacaoCompletedEventHandler(ByVal sender As Object, ByVal e As executarSolicitarAutorizacaoCompletedEventArgs)
    
End Namespace
