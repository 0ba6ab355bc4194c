' Partial Windows Form class that declares the form's link, radio-button, panel and button
' controls, creates its helper objects for SQL, commands, dates and alerts, and holds the flags
' and rows that other code reads and sets. The designer-built controls are created in the
' constructor. Dispose releases the component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ContaCorrenteLink As LinkLabel
    Friend WithEvents ClienteLink As LinkLabel
    Friend WithEvents OutrosLink As LinkLabel
    Friend WithEvents NaoImpRadioButton As RadioButton
    Friend WithEvents SimImpRadioButton As RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents F6Button As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TotalLink As LinkLabel

    Public _strTerminal As New ImpressoraFiscal.Fiscal.Terminal
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    Private _oData As New Auxiliares.Data
    Private _oMsg As New Auxiliares.FrmShowAlert

    ''' <summary>
    ''' As New Boolean gives each flag the default False, so every flag starts cleared.
    ''' </summary>
    Private _bAlt, _bVisualiza As New Boolean
    Private _bEcf, _bVerEcf, _bFechado As New Boolean
    Private _bPbm As New Boolean
    Private _bTEF As New Boolean
    Private _drTerminal As DataRow
    Private _drAcesso As DataRow = Nothing
    Private _ReadFileImprimir As IO.StreamReader
    ''' <summary>
    ''' This conversion yields a zero-length string, so these text fields start non-Nothing.
    ''' </summary>
    Private _sStsInicial As New String(CType(String.Empty, Char()))

    Public _bCheck As Boolean = False
    Public _drCaixa As DataRow
    Public _drUsuario As DataRow
    Public _bFaturamento As Boolean
    Public _bTotal As Boolean
    Public _bManual As Boolean = False
    Public _sCaixa As New String(CType(String.Empty, Char()))
    Public _sUsuarioAutoriza As New String(CType(String.Empty, Char()))

    ''' <summary>
    ''' Public constants let other code compare operation kinds against one shared spelling.
    ''' </summary>
    Public Const sCancelamento As String = "CANCELAMENTO"
    Public Const sDevolucao As String = "DEVOLUCAO"
    Public Const sEntrada As String = "ENTRADA"
    Public Const sQuitacao As String = "QUITACAO"
    Public Const sSaida As String = "SAIDA"
    Public Const sVenda As String = "VENDA"

    ''' <summary>
    ''' The field initializers above have already run when the controls are built here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form dispose even if disposing the container throws.
        Try
            ' The container is released only on explicit disposal, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
