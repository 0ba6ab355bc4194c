' Declares the controls and working state of a Windows form that links to database, grid and other
' form classes. Field initializers create helper objects and other forms when the form is
' constructed. The constructor then runs InitializeComponent. Dispose releases the designer's
' component container before handing off to the base form.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Almevik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' The container is released only on explicit disposal, when disposing is True, not
            ' during finalization. It is skipped while it is still Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose runs on every path, so the form's own window and control resources
            ' are always released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets other members handle these controls' events with Handles clauses. Friend
    ''' access exposes them to any code in the same assembly.
    ''' </summary>
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProdMovDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents LoteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents QtdeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DescricaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents OperacaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IndiceFiscalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents AliquotaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents DescontoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents PrecoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents F2Button As System.Windows.Forms.Button
    Friend WithEvents SerieTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SerieLabel As System.Windows.Forms.Label
    Friend WithEvents DespesasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents EstoqueLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents BaseSTTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label

    '-----------------------------
    '  Intância de Classes
    '-----------------------------   
    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Each New initializer here runs on every construction of this form, before
    ''' InitializeComponent. _oBrowser further down creates a second, separate FormbrowsePrd
    ''' instance.
    ''' </summary>
    Private _oBrow As New FormbrowsePrd
    ''' <summary>
    ''' _oComando and _oComandoFiscal are two distinct GenericCommand objects, so work on one does
    ''' not touch the other.
    ''' </summary>
    Private _oComando As New Conexao.GenericCommand
    Private _oComandoFiscal As New Conexao.GenericCommand
    Private _oData As New Auxiliares.Data
    Private _oMsg As New Auxiliares.FrmShowAlert
    Private _frmInsert As New FormInsert

    '----------------------------
    '  Declaração de Variaveis
    '----------------------------
    Private _drOcor As DataRow
    Private _drClien As DataRow
    Private _drLoja As DataRow
    Private _drProduto As DataRow
    Private _drNota As DataRow
    Private _drTrans As DataRow
    Private _drEmpresa As DataRow
    Private _drNfe As DataRow
    ''' <summary>
    ''' The array has no size and stays Nothing until it is assigned.
    ''' </summary>
    Private _drTrib() As DataRow

    ''' <summary>
    ''' These tables start empty, with no columns or rows, so they are never Nothing before being
    ''' filled.
    ''' </summary>
    Private _dtLoja As New DataTable
    Private _dtOcor As New DataTable
    Private _dtAux As New DataTable
    Private _dtDevNota As New DataTable
    Private _dtNota As New DataTable
    Private _dtDup As New DataTable
    Private _dtTrib As New DataTable
    ''' <summary>
    ''' These Integers start at 0 and the Booleans below start at False until code assigns them.
    ''' </summary>
    Private _iAux As Integer
    Private _iPosicao As Integer
    Private _bLote As Boolean
    Private _bNfe As Boolean
    Private _bClien As Boolean
    Private _bPrimeiro As Boolean
    Private _bTecnica As Boolean
    Private _bCfop As Boolean
    Private _bXml As Boolean
    Private _dsLote As New DataSet
    ''' <summary>
    ''' These strings start empty rather than Nothing, so string operations on them work before they
    ''' are set.
    ''' </summary>
    Private _sDtMov As New String(String.Empty)
    Private _sNroMov As New String(String.Empty)
    Private _sLoja As New String(String.Empty)
    Private _sArquivo As New String(String.Empty)
    Private _sDiretorio As New String(String.Empty)
    Private sNroPedido As New String(String.Empty)
    Private _sLote As New String(String.Empty)
    Private strDados As New DadosFiscais
    ''' <summary>
    ''' Because this field is Public, code outside the form can read or replace this Permissão
    ''' instance.
    ''' </summary>
    Public _strPermis As New Permissão
    Private _frmLojas As New FormLoja
    Private _dsPedido As New DataSet
    Private _strTrans As New TRANSPORTE
    Private _strNota As New Nota
    ''' <summary>
    ''' Unlike _strDup, this list has no New, so it is Nothing until a list is assigned.
    ''' </summary>
    Private _strProd As List(Of Produtos)
    Private _strDup As New List(Of Duplicata)
    Private _oVenc As New FormPrVcto
    Private _frmCfop As New FormCfop001
    Private _oBrowser As New FormbrowsePrd
    Private _frmDown As New XmlDown.FormDown

    ''' <summary>
    ''' InitializeComponent must run first so the control fields above are created before anything
    ''' uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
