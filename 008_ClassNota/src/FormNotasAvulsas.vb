' Designer-side part of a Windows form that holds a check box and the form's working state: an NFe
' document object, an XML/JSON helper, an array of product lines, a string list, saved text
' snapshots, file paths and two flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormNotasAvulsas
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' Components may still be Nothing if never assigned, so it is checked before use.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach to this check box with Handles clauses.
    ''' </summary>
    Friend WithEvents CheckBoxAlteraEstoque As System.Windows.Forms.CheckBox

    Dim oNotasAvulsas As NFeSefaz.TNFe
    Dim oXMLClass As Auxiliares.clsXMLJSonClass

    ''' <summary>
    ''' Declared without bounds, so the array stays Nothing until it is assigned or ReDim'd.
    ''' </summary>
    Dim oProdutos() As NFeSefaz.TNFeInfNFeDet

    Dim lstECFSeries As List(Of String)
    Dim sGuardaDados As String
    Dim sGuardaDestinatario As String
    Dim sGuardaProduto As String
    Dim sPathXML As String
    Dim sPathXMLSalvos As String
    Dim sAlteraEstoque As String
    Dim bClose As Boolean
    Dim bForcaQAlterou As Boolean
End Class
