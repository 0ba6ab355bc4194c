' Wraps one MObterEmpresasIncCartRequestBody as an unwrapped WCF message contract, so the body
' member itself becomes the SOAP body element.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.ServiceModel

Namespace wsWSConvenio
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class MObterEmpresasIncCartRequest
        
        ''' <summary>
        ''' Written as the element MObterEmpresasIncCart in the namespace wsconvenio. The
        ''' parameterless constructor leaves it Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="MObterEmpresasIncCart", [Namespace]:="wsconvenio", Order:=0)>  _
        Public Body As PBM.wsWSConvenio.MObterEmpresasIncCartRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given reference without copying or checking it.
        ''' </summary>
        Public Sub New(ByVal Body As PBM.wsWSConvenio.MObterEmpresasIncCartRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
End Namespace
