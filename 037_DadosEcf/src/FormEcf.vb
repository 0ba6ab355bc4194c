' Windows Forms form holding designer labels, a tooltip and working state: a SQL helper and
' command, two data tables, a date helper, a store code, and public connection, terminal, type,
' date and focus fields. The constructor calls InitializeComponent, and Dispose frees the
' component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormEcf
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents DscTerminalLabel As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents Label36 As Label

    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oComando As New Conexao.GenericCommand
    Private _dtDadosEcf As New DataTable
    Private _dtEcf As New DataTable
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' The store code starts empty, built from an empty character array.
    ''' </summary>
    Private _sCodLoja As String = New String(CType(String.Empty, Char()))
    Public _tpConexao As Auxiliares.Auxiliar.TipoConexao
    Public _sNroTerminal As String
    Public _sTipo As String
    Public _sData As String
    Public _oObjectFocus As Object = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if freeing the container throws.
        Try
            ' The container is skipped when disposing is False, as in a finalizer pass, or when no
            ' container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
