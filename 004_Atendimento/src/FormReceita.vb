' Declares the controls, helper objects and state fields of a Windows form and releases its
' component container when the form is disposed. The constructor runs InitializeComponent, which
' builds the controls. Several tables, rows and flags are Public, so code outside the class can
' read or set them directly.
Imports Conexao.ADOSeven
Imports System.Drawing.Printing
Imports System.IO
Imports Auxiliares
Imports Identificacao
''' <summary>
''' FormReceita
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormReceita
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if releasing the components throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' left alone. components stays Nothing if no component was ever added.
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
    ''' WithEvents lets Handles clauses bind to these controls' events. Friend opens them to the
    ''' rest of the assembly.
    ''' </summary>
    Friend WithEvents NotificacaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents PrescricaoMaskedTextBox As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents UFComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents TipoDocComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents OrgaoComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents NroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents BairroTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CidadeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents CepTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents TelefoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents ObsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents onlineLabel As System.Windows.Forms.Label
    Friend WithEvents NomeCRTextBox As System.Windows.Forms.TextBox
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents prtDoc As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Field initializers create these helpers when the form is constructed, before the constructor
    ''' body calls InitializeComponent.
    ''' </summary>
    Private _oAdo As New GenericSql
    Private _oComandoLocal As New Conexao.GenericCommand
    Private _oComandoOn As New Conexao.GenericCommand
    Private _oData As New Auxiliares.Data

    ''' <summary>
    ''' Boolean fields start as False until assigned.
    ''' </summary>
    Private _bEnter As Boolean
    Private _bVerifica As Boolean
    Public _drCliente As DataRow
    Public _drDep As DataRow

    ''' <summary>
    ''' Both tables start empty, with no columns defined.
    ''' </summary>
    Public _dtPrdReceita As New DataTable
    Public _dtReceita As New DataTable

    Public _bSair As Boolean
    Public _bOnline As Boolean
    Public _bVerProdutos As Boolean

    Public _iSel As Integer
    ''' <summary>
    ''' Starting with String.Empty instead of Nothing lets the value be compared or concatenated
    ''' before it is first assigned.
    ''' </summary>
    Private _sNroOrc As String = String.Empty
    ''' <summary>
    ''' Stays Nothing until a reader is assigned.
    ''' </summary>
    Private _ReadFileImprimir As StreamReader

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
