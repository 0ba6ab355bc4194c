' Designer-generated half of a Windows Forms form class. It declares the form's controls as
' WithEvents fields and keeps a component container that Dispose releases before the base form
' cleans up. It also holds private state fields: Boolean flags, a DataRow, a GenericCommand and
' two integers.
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports clseCommerce
Imports FormSel001

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is always disposed, even if releasing the
        ' components throws.
        Try
            ' Components are released only on explicit disposal (disposing is True), not from
            ' finalization, and only if the container was created.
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
    ''' WithEvents lets Handles clauses attach handlers to these controls, and assigning a new
    ''' control to a field moves its handlers to that control.
    ''' </summary>
    Friend WithEvents DescontoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LojaPanel As System.Windows.Forms.Panel
    Friend WithEvents MultilojaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LojaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PercTextBox As System.Windows.Forms.TextBox
    Friend WithEvents QtdRadionButton As System.Windows.Forms.RadioButton
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ComboBoxeCommerce As System.Windows.Forms.ComboBox
    Friend WithEvents LabeleCommerce As System.Windows.Forms.Label
    Friend WithEvents TextBoxECAcrescimo As System.Windows.Forms.TextBox
    Friend WithEvents LabelECAcrescimoPerc As System.Windows.Forms.Label
    Friend WithEvents LabelECAcrescimo As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents EstoqueLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' Until assigned, these fields keep Visual Basic defaults: False for the flags, Nothing for
    ''' the references and 0 for the integers.
    ''' </summary>
    Private oeCommerce As eCommerce
    Private _bSel As Boolean
    Private _bPreenche As Boolean
    Private _bWin As Boolean
    Private _bDescCusto As Boolean
    Private _bTecnica As Boolean
    Private _drPromo As DataRow
    Private _oComando As GenericCommand
    Private _iPosicao As Integer
    Private _iQtdPromo As Integer

End Class
