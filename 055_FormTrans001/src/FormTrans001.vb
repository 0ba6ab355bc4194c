' Declares the fields of a Windows Forms window: its designer controls (a tab control with a page,
' a data grid, a text box, function-key buttons and many labels) and the working state the form
' keeps. That state includes lists, datasets, a current row, strings, flags and helper objects
' built when the form is created. The constructor builds the controls, and Dispose releases the
' designer container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these controls through Handles clauses; replacing a
    ''' control instance moves those handlers to the new one.
    ''' </summary>
    Friend WithEvents LojaTabPage0 As System.Windows.Forms.TabPage
    Friend WithEvents DLabel As System.Windows.Forms.Label
    Friend WithEvents F7Button As System.Windows.Forms.Button
    Friend WithEvents MinimoLabel As System.Windows.Forms.Label
    Friend WithEvents F8Button As System.Windows.Forms.Button
    Friend WithEvents MinLabel As System.Windows.Forms.Label
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents InformadaLabel As System.Windows.Forms.Label
    Friend WithEvents F12Button As System.Windows.Forms.Button
    Friend WithEvents InfLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProdLabel As System.Windows.Forms.Label
    Friend WithEvents EstoqLabel As System.Windows.Forms.Label
    Friend WithEvents EmbLabel As System.Windows.Forms.Label
    Friend WithEvents AtribsLabel As System.Windows.Forms.Label
    Friend WithEvents LnhaLabel As System.Windows.Forms.Label
    Friend WithEvents Atributo2Label As System.Windows.Forms.Label
    Friend WithEvents VlrLabel As System.Windows.Forms.Label
    Friend WithEvents LinhaLabel As System.Windows.Forms.Label
    Friend WithEvents QtdLabel As System.Windows.Forms.Label
    Friend WithEvents VlVdaLabel As System.Windows.Forms.Label
    Friend WithEvents VlrCmpLabel As System.Windows.Forms.Label
    Friend WithEvents Atributo1Label As System.Windows.Forms.Label
    Friend WithEvents DtVLabel As System.Windows.Forms.Label
    Friend WithEvents EmbalagemLabel As System.Windows.Forms.Label
    Friend WithEvents DtQLabel As System.Windows.Forms.Label
    Friend WithEvents AbcQtdLabel As System.Windows.Forms.Label
    Friend WithEvents AbcV_Label As System.Windows.Forms.Label
    Friend WithEvents AbcVlrLabel As System.Windows.Forms.Label
    Friend WithEvents RankV_Label As System.Windows.Forms.Label
    Friend WithEvents RankQtdLabel As System.Windows.Forms.Label
    Friend WithEvents RankQ_Label As System.Windows.Forms.Label
    Friend WithEvents RankVlrLabel As System.Windows.Forms.Label
    Friend WithEvents AbcQ_Label As System.Windows.Forms.Label
    Friend WithEvents dtCompraLabel As System.Windows.Forms.Label
    Friend WithEvents DiasLabel As System.Windows.Forms.Label
    Friend WithEvents VlrCompraLabel As System.Windows.Forms.Label
    Friend WithEvents dtVendaLabel As System.Windows.Forms.Label
    Friend WithEvents VlrVendaLabel As System.Windows.Forms.Label
    Friend WithEvents LojaTabControl As System.Windows.Forms.TabControl
    Friend WithEvents ProdutoLabel As System.Windows.Forms.Label
    Friend WithEvents EstoqueLabel As System.Windows.Forms.Label
    Friend WithEvents PendLabel As System.Windows.Forms.Label
    Friend WithEvents PendenteLabel As System.Windows.Forms.Label
    Friend WithEvents xDiaLabel As System.Windows.Forms.Label
    Friend WithEvents DemMultLabel As System.Windows.Forms.Label
    Friend WithEvents DemandaLabel As System.Windows.Forms.Label
    Friend WithEvents DemLabel As System.Windows.Forms.Label
    Friend WithEvents MrgLabel As System.Windows.Forms.Label
    Friend WithEvents FabLabel As System.Windows.Forms.Label
    Friend WithEvents MargemLabel As System.Windows.Forms.Label
    Friend WithEvents FabricanteLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ExcessoLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DestinoLabel As System.Windows.Forms.Label
    Friend WithEvents ProdutosDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents DscLojaLabel As System.Windows.Forms.Label
    Friend WithEvents TransferirTextBox As System.Windows.Forms.TextBox

    '-----
    Public _arrCodLoja As New ArrayList()
    ''' <summary>
    ''' Public fields can be read or assigned from code outside the form; the strings below start as
    ''' String.Empty, so they are never Nothing before first use.
    ''' </summary>
    Public _arrDscLoja As New ArrayList()
    ''' <summary>
    ''' Private list, unlike the public code and description lists above it.
    ''' </summary>
    Private _arrLojas As New ArrayList()
    Public _sSelecao As String = String.Empty
    Public _sNroDia As String = String.Empty
    Public _sNroDiasVda As String = String.Empty
    '-----
    Private _bAltera As Boolean = False
    '-----
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    Private _oData As New Auxiliares.Data
    Private _oFont As New Font("Arial", 8, FontStyle.Bold)
    Private _oMsg As New Auxiliares.FrmShowAlert()
    '-----
    Private _dAnterior As Decimal
    Private _drTrans As DataRow
    ''' <summary>
    ''' Both datasets start empty, so code can add tables to them without a null check.
    ''' </summary>
    Private _dsSelecao As New DataSet
    Private _dsLoja As New DataSet
    Private _iLojaSel As Integer
    '-----
    Private _strRel As New StrRelatorio
    Private _sLojaDestino As String = String.Empty
    Private _sLojaOrigem As String = String.Empty
    Private _sData As String = String.Empty
    Private _sTransfer As String = String.Empty
    Private _bHabF12 As Boolean

    ''' <summary>
    ''' VB runs the field initializers above before this body, so the helper objects already exist
    ''' when InitializeComponent creates and lays out the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose call, not on a finalizer pass,
            ' and only when the designer created it, since it can be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form releases its window handle and its child controls here.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
