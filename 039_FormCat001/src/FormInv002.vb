' Declares the fields behind an inventory form: its on-screen controls, the data tables and helper
' objects it keeps while open, and two worker threads. Every field initializer runs when the form
' is constructed, before the constructor body calls InitializeComponent to build the controls. The
' threads are created bound to FinalizaInventario and Backup but are not started here.
Imports Conexao
Imports Conexao.BraneRo
Imports System.Threading
Imports Auxiliares

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base disposal run even if releasing the components throws. When
        ' disposing is False, the call comes from finalization, so the component container is left
        ' alone and only base cleanup runs.
        Try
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
    ''' These controls are declared WithEvents so that Handles clauses can attach to their events.
    ''' InitializeComponent creates and places them, so each one is Nothing until the constructor
    ''' has run.
    ''' </summary>
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents ProdutoDataGridView As DataGridView
    Friend WithEvents Label9 As Label
    Friend WithEvents F9Button As Button
    Friend WithEvents F12Button As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents F12ConfirmaButton As Button
    Friend WithEvents F9SairButton As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents ProdutoLabel As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Atributo1Label As Label
    Friend WithEvents EnderecoLabel As Label
    Friend WithEvents Atributo2Label As Label
    Friend WithEvents EstoqueLabel As Label
    Friend WithEvents EstLabel As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents MinLabel As Label
    Friend WithEvents DemLabel As Label
    Friend WithEvents EstDemCheckBox As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents VencCheckBox As CheckBox
    Friend WithEvents Label32 As Label
    Friend WithEvents TotInfLabel As Label
    Friend WithEvents VlrInformadoLabel As Label
    Friend WithEvents TotCatLabel As Label
    Friend WithEvents QtdTextBox As TextBox
    Friend WithEvents MinTextBox As TextBox
    Friend WithEvents DemTextBox As TextBox
    Friend WithEvents VlrEstoqueLabel As Label
    Friend WithEvents CatalogoTextBox As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents PaginaComboBox As ComboBox
    Friend WithEvents CodProdutoTextBox As TextBox
    Friend WithEvents CodProdutoLabel As Label
    Friend WithEvents AtalhoLabel As Label
    Friend WithEvents VlrDiferencaLabel As Label
    Friend WithEvents DifLabel As Label
    Friend WithEvents MsgLabel As Label
    Friend WithEvents Timer1 As Timer

    Public _sCodLoja As String
    Public _bFechaInv As Boolean

    Private _bSel As Boolean
    Dim _dtInvPrd, _dtInv As DataTable
    Dim _oAdo As New GenericSql
    Dim _oCommando As New GenericCommand
    Dim _oData As New Auxiliares.Data
    Dim _oGrava As New SFiles
    ''' <summary>
    ''' Using New on Integer yields its default value, so these counters start at 0.
    ''' </summary>
    Dim _iSel As New Integer
    Dim _iPage As New Integer
    Dim _dsLote As New DataSet
    Dim _sOrder As String
    Dim _strDados As New strItensMov
    Dim _oMsg As New FrmShowAlert
    Dim _strDado As New StrEstoque
    Dim _sNroInv As String
    Dim _sLinha As New String(String.Empty)
    Dim _sImprimir As New String(String.Empty)
    Dim _sDataMov As New String(String.Empty)
    ''' <summary>
    ''' This second form is built eagerly each time this form is constructed, even if it is never
    ''' shown.
    ''' </summary>
    Dim _TelaVenc As New Almevik.FormPrVcto
    ''' <summary>
    ''' New Boolean gives False, so all four flags start cleared.
    ''' </summary>
    Dim _bAlt, _bDiferenca, _bSalva, _bGravouItens As New Boolean
    ''' <summary>
    ''' Each form instance gets its own unstarted Thread objects. A Thread can be started only once,
    ''' so repeating this work would need a new Thread instance.
    ''' </summary>
    Dim _thGrava As New Thread(AddressOf FinalizaInventario)
    Dim _thBackup As New Thread(AddressOf Backup)
    Dim _dtBkp As New DataTable

    ''' <summary>
    ''' Field initializers, including the threads and the second form, run before this body.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
