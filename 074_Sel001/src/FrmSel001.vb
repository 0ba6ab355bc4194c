' Windows Forms partial class for a selection form. It holds the form's labels, masked date boxes,
' text boxes, radio buttons, timer and buttons, plus public flags and a public DataTable that
' outside code can read or set. It also keeps DataTables, DataRows and helper objects that the
' form creates for itself. The constructor builds the controls, and Dispose releases the
' components container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmSel001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenorItemLabel As Label
    Friend WithEvents MaiorItemLabel As Label
    Friend WithEvents DataAteMaskedTextBox As MaskedTextBox
    Friend WithEvents DatadeMaskedTextBox As MaskedTextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents DadosPanel As Panel
    Friend WithEvents Label14 As Label
    Friend WithEvents GravadoLabel As Label
    Friend WithEvents LidosLabel As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents TotalLabel As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents SubstanciaLabel As Label
    Friend WithEvents SubstanciaTextBox As TextBox
    Friend WithEvents F6Button As Button
    Friend WithEvents Label17 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents MsgNDiasLabel As Label
    Friend WithEvents DiasNVdaTextBox As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents OrcamentosRadioButton As RadioButton
    Friend WithEvents VendasRadioButton As RadioButton
    Friend WithEvents Label16 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents DiasCpaTextBox As TextBox
    Friend WithEvents MsgNCpaDiasLabel As Label
    Friend WithEvents NDiasLabel As Label
    Friend WithEvents DiasLabel As Label
    Friend WithEvents NovoCheckBox As CheckBox

    ''' <summary>
    ''' These public flags all start False, and code outside the class can read or change them.
    ''' </summary>
    Public Sair As Boolean = False
    Public bF6 As Boolean = False
    Public bF12 As Boolean = False

    Public bTodos As Boolean = False
    Public bNada As Boolean = False
    Public bVazio As Boolean = False
    Dim _bTecnica As Boolean

    ''' <summary>
    ''' These rows start as Nothing, so code must assign them before reading their fields.
    ''' </summary>
    Dim drPesquisa As DataRow = Nothing
    Dim drPadrao As DataRow = Nothing
    Dim drPromo As DataRow = Nothing

    ''' <summary>
    ''' sTipo is public and starts as "P".
    ''' </summary>
    Public sTipo As String = "P"
    ''' <summary>
    ''' The value starts as an empty string rather than Nothing, so string calls on it work before
    ''' it is assigned.
    ''' </summary>
    Dim sCodFab As New String(String.Empty)


    Dim _sDtNovo As New String(String.Empty)

    ''' <summary>
    ''' Field initializers run before the constructor body, so each form instance has its own helper
    ''' objects before InitializeComponent runs.
    ''' </summary>
    Dim oADOSeven As New Conexao.ADOSeven.GenericSql()

    Dim GC As New Conexao.GenericCommand
    Public oSelecionado As New Almevik.ProPublicas.PadraoSelecao
    Dim _oData As New Auxiliares.Data
    Dim oMsg As New Auxiliares.FrmShowAlert
    Dim oBrowser As New Almevik.FormbrowsePrd

    ''' <summary>
    ''' dtSel starts as an empty table rather than Nothing.
    ''' </summary>
    Public dtSel As New DataTable
    Dim dtFabricante As New DataTable
    Dim dtProduto As New DataTable
    Dim dtEmpbas As New DataTable

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is False on the finalizer path, and then managed objects are left
        ' alone. The components field can be Nothing, hence the check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call always runs so that the form itself is released.
        MyBase.Dispose(disposing)
    End Sub

End Class
