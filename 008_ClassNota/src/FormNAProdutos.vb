' Declares the designer-held part of a Windows form for entering product lines: labels, text
' boxes, a lot group box, a tab control and a check box for quantity, code, lot and tax values. It
' also holds fields for NF-e item detail records, a destination document string, tax data, XML
' helpers and path strings. Dispose frees the designer's component container before the base form
' disposes itself.
Imports PAF.AtoCotepe

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormNAProdutos
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is disposed only on an explicit Dispose call and only when it exists;
            ' a finalizer-driven call with disposing False skips managed cleanup.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form still releases its resources even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBoxQuantidade As TextBox
    Friend WithEvents TextBoxcProd As TextBox
    Friend WithEvents LabelOutrasDespesas As Label
    Friend WithEvents GroupBoxLote As GroupBox
    Friend WithEvents LabelDtValidade As Label
    Friend WithEvents LabelDtFabricacao As Label
    Friend WithEvents TextBoxLoteQuantidade As TextBox
    Friend WithEvents LabelLoteQuantidade As Label
    Friend WithEvents LabelLoteNumero As Label
    Friend WithEvents TextBoxLoteNumero As TextBox
    Friend WithEvents LabelDesconto As Label
    Friend WithEvents LabelValorUnitario As Label
    Friend WithEvents LabelUnidade As Label
    Friend WithEvents LabelNCM As Label
    Friend WithEvents LabelCFOP As Label
    Friend WithEvents LabelCEST As Label
    Friend WithEvents LabelEAN As Label
    Friend WithEvents LabelDescricao As Label
    Friend WithEvents LabelQuantidade As Label
    Friend WithEvents LabelCodigo As Label
    Friend WithEvents TabControlProduto As TabControl
    Friend WithEvents LabelIPIVal As Label
    Friend WithEvents LabelIPIPer As Label
    Friend WithEvents TextBoxIPIPer As TextBox
    Friend WithEvents TextBoxpFCP As TextBox
    Friend WithEvents LabelpFCP As Label
    Friend WithEvents TextBoxpFCPST As TextBox
    Friend WithEvents LabelFCPST As Label
    Friend WithEvents CheckBoxIncluirBC As CheckBox
    Friend WithEvents TextBoxpDif As TextBox
    Friend WithEvents LabelpDif As Label
    Friend WithEvents TextBoxvICMSST As TextBox
    Friend WithEvents LabelvICMSST As Label

#Region "Declarações"

    ''' <summary>
    ''' Public array of NF-e item records, so code outside the form can read or replace it directly.
    ''' </summary>
    Public _oProdutos() As NFeSefaz.TNFeInfNFeDet
    Public _DocumentoDestino As String

    Private strImpostoProdutoOriginal As Nota.strDadosImposto

    Private oData As Auxiliares.Data
    Private strDados As Conexao.Util.Server
    Private oNotasAvulsas As NFeSefaz.TNFe
    Private oXMLClass As Auxiliares.clsXMLJSonClass

    Private lstECFSeries As List(Of String)

#End Region


    Dim sGuardaDados As String
    Dim sGuardaxProd As String
    Dim sGuardaProduto As String
    Dim sPathXML As String
    Dim sPathXMLSalvos As String

    Dim sinfAdProd As String


End Class
