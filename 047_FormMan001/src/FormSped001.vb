' Only declarations appear: Boolean flags, three DataRow references, two fields of project types
' and the controls the form holds, with no method reading or writing them. Every Boolean starts as
' False and every DataRow as Nothing until something assigns it. The imports bring in OLE DB data
' access and project namespaces for the types named below.
Imports Auxiliares
Imports Conexao
Imports System.Data.OleDb
Imports Almevik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each flag is False when the form is constructed, and nothing here resets it, so any code
    ''' that needs a known value must set the flag itself before relying on it.
    ''' </summary>
    Private _f2Active As Boolean
    Private _exitByF9 As Boolean
    Private _bF8 As Boolean
    Private _liquidAdjusted As Boolean
    Private _bSubs As Boolean
    Private _bRec As Boolean
    Private _bCfop As Boolean
    Private _bGridCfop As Boolean
    Private _bCalc As Boolean
    Private _hasSelection As Boolean
    Private _bNovo As Boolean
    Private _bPrimeiro As Boolean

    ''' <summary>
    ''' These rows stay Nothing until assigned, so any reader must check for Nothing before touching
    ''' their columns.
    ''' </summary>
    Private _drRelacionado As DataRow
    Private _drIcmsMov As DataRow
    Private _drProduto As DataRow

    Private _strProd As strProduto
    ''' <summary>
    ''' As a Public field rather than a property, _strNota can be read and replaced by any code
    ''' holding a reference to the form, and no notification runs when it changes.
    ''' </summary>
    Public _strNota As DadoNota

    ''' <summary>
    ''' Like the flags above, bShow starts as False until assigned.
    ''' </summary>
    Private bShow As Boolean

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets handlers attach through Handles clauses, and
    ''' assigning a different control to one of these fields moves those handlers to the new
    ''' instance.
    ''' </summary>
    Friend WithEvents F12ConfirmaButton As System.Windows.Forms.Button
    Friend WithEvents EmissaoMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents DataMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents F8AlteraButton As System.Windows.Forms.Button
    Friend WithEvents EstLabel As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents PercLabel As System.Windows.Forms.Label
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents UFComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents F2AlternaButton As System.Windows.Forms.Button
    Friend WithEvents F7DadosButton As System.Windows.Forms.Button
    Friend WithEvents F9SairButton As System.Windows.Forms.Button
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents EmbLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    ''' <summary>
    ''' RadioButtons that share a parent container are mutually exclusive, so these three act as one
    ''' choice only if they are added to the same container.
    ''' </summary>
    Friend WithEvents LojaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FabricanteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ClienteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NotaTabControl As System.Windows.Forms.TabControl
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents DanfeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label

End Class
