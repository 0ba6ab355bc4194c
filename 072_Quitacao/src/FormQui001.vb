' Holds the form's shared state: helper objects, public flags, decimal totals starting at zero,
' two string lists, and store, cashier and terminal strings starting empty. It also supplies the
' constructor, which builds the designer controls, and Dispose, which releases the designer's
' component container before the base form.
Imports System.Data

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Const cstSeparator = "|"

    Dim oData As New Auxiliares.Data
    Dim oUtil As New Conexao.Util
    Dim oFuncao As New TorneRia.SFuncoes
    Dim oSfile As New Auxiliares.SFiles

    Public bCheckOut As Boolean
    Public bNotaFical As Boolean
    Public bF12 As Boolean
    Public _bTotal As Boolean
    Public cConvenio As Char = "O"c

    Dim bDspMsgPrd As Boolean


    ''' <summary>
    ''' Decimals cannot be Nothing, so any code reading these totals before they are assigned gets
    ''' zero.
    ''' </summary>
    Dim dGlobalJuros As Decimal = 0
    Dim dGlobalSaldo As Decimal = 0
    Dim dGlobalEncargo As Decimal = 0
    Dim dGlobalCompras As Decimal = 0
    Dim dGlobalAcrescimo As Decimal = 0
    Dim dGlobalDesconto As Decimal = 0
    Dim dGlobalTotalaReceber As Decimal = 0
    Dim dGlobalPagamento As Decimal = 0
    Dim lTituloVendas As New Generic.List(Of String), lVendasMarcadas As New Generic.List(Of String)

    Public oADOSeven As New Conexao.ADOSeven.GenericSql
    Dim oComando As New Conexao.GenericCommand
    Dim oFocused As New Object

    Public oValores As New vlrStruct

    Dim oJuros As New TorneRia.Juros
    Dim dtAux As New DataTable
    Dim _dtItens As New DataTable

    Dim oMsg As New Auxiliares.FrmShowAlert

    Dim sGrupo As String = String.Empty
    Dim dEncPct As Decimal = 0
    Dim oBrown As New Auxiliares.browseForm
    ''' <summary>
    ''' New String(String.Empty) produces an empty string, so these public fields start empty rather
    ''' than Nothing.
    ''' </summary>
    Public sLoja As String = New String(String.Empty)
    Public sCaixa As String = New String(String.Empty)
    Public sTerminal As String = New String(String.Empty)

    Dim frmPagto As New FormPagto

    Public oPub As New TorneRia.publica

    Private diasCarencias As Integer = 0
    Dim dtaVencimento As String = New String(String.Empty)

    Dim _sDtFirst As String = New String(String.Empty)

    ''' <summary>
    ''' InitializeComponent must run first so the designer's controls exist before any other code on
    ''' the form uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit dispose and only when the designer created
        ' one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is always disposed, whether or not a container existed.
        MyBase.Dispose(disposing)
    End Sub

End Class
