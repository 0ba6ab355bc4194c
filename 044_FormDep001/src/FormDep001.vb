' Designer half of a Windows Forms form. It declares the form's controls as WithEvents fields and
' the form's working state: data tables, a data row, string and Boolean flags, a limit value and
' helper objects. Dispose releases the designer's component container before handing off to the
' base form. The constructor builds the control tree through InitializeComponent. Field
' initializers run before the constructor body, so every helper object created with New already
' exists when the controls are built.
Imports System.ComponentModel
Imports TorneRia
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.PesquisaSql
Imports ClassComun

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FormDep001
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed if releasing the component
        ' container throws.
        Try
            ' disposing is False when called from the finalizer, and managed components must not
            ' be touched then. The container can also be Nothing when no component on the form
            ' needed one.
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
    ''' WithEvents lets handlers declared with Handles clauses attach to whatever control instance
    ''' is later assigned to these fields, and move with it if the field is reassigned.
    ''' </summary>
    Friend WithEvents codigoLabel As Label
    Friend WithEvents limiteLabel As Label
    Friend WithEvents nomeLabel As Label
    Friend WithEvents situacaoLabel As Label
    Friend WithEvents debitoLabel As Label
    Friend WithEvents malaDiretaLabel As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents situacaoTextBox As TextBox
    Friend WithEvents debitoValorLabel As Label
    Friend WithEvents nomeTextBox As TextBox
    Friend WithEvents saldoLabel As Label
    Friend WithEvents saldoValorLabel As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents dataLabel As Label
    Friend WithEvents dataMaskEdit As MaskedTextBox
    Friend WithEvents endLabel As Label
    Friend WithEvents endTextBox As TextBox
    Friend WithEvents cidadeLabel As Label
    Friend WithEvents cidadeTextBox As TextBox
    Friend WithEvents nroImovelLabel As Label
    Friend WithEvents nroImovelTextBox As TextBox
    Friend WithEvents cepLabel As Label
    Friend WithEvents cepTextBox As TextBox
    Friend WithEvents foneLabel As Label
    Friend WithEvents foneTextBox As TextBox
    Friend WithEvents grupoLabel As Label
    Friend WithEvents ufLabel As Label
    Friend WithEvents ufComboBox As ComboBox
    Friend WithEvents grupoComboBox As ComboBox
    Friend WithEvents setorComboBox As ComboBox
    Friend WithEvents setorLabel As Label
    Friend WithEvents cpfcnpjLabel As Label
    Friend WithEvents cpfCnpjTextbox As TextBox
    Friend WithEvents f8Button As Button
    Friend WithEvents f9Button As Button
    Friend WithEvents situLabel As Label
    Friend WithEvents f7Button As Button
    Friend WithEvents redoButton As Button
    Friend WithEvents f12Button As Button
    Friend WithEvents cancButton As Button
    Friend WithEvents delButton As Button
    Friend WithEvents f4Button As Button
    Friend WithEvents f3Button As Button
    Friend WithEvents Label21 As Label
    Friend WithEvents limiteMaskEdit As MaskedTextBox
    Friend WithEvents bairroLabel As Label
    Friend WithEvents bairroTextBox As TextBox
    Friend WithEvents complLabel As Label
    Friend WithEvents complTextBox As TextBox
    Friend WithEvents codigoMaskEdit As MaskedTextBox
    Friend WithEvents BloqueadoCheckBox As CheckBox
    Friend WithEvents MilhagenCheckBox As CheckBox
    Friend WithEvents LimpezaButton As Button
    Friend WithEvents AdmissaoMaskEdit As MaskedTextBox
    Friend WithEvents AdmissaoLabel As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents SexoLabel As Label
    Friend WithEvents FemininoRadioButton As RadioButton
    Friend WithEvents MasculinoRadioButton As RadioButton
    Friend WithEvents Timer1 As Timer

#Region "Variaveis"
    '---- Data Table
    Dim objtable As New DataTable
    ''' <summary>
    ''' A second table kept apart from objtable, so the two result sets never overwrite each other.
    ''' </summary>
    Dim _dtDep As New DataTable

    '---- Data Row
    Dim drPesquisar As DataRow

    '---- Variaveis String
    Dim sCodMax As New String(String.Empty)
    Dim sSelectString As New String(String.Empty)
    Dim sTempCod As New String(String.Empty)
    Dim sTabela As New String(String.Empty)
    Dim sTela As New String(String.Empty)
    ''' <summary>
    ''' These Public fields and the flags below can be read or set from outside the class, so
    ''' callers can hand values to the form.
    ''' </summary>
    Public sCodCli As New String(String.Empty)
    Public sCodDep As New String(String.Empty)
    Public sModo As New String(String.Empty)

    '---- Variaveis Boolean
    Dim bTecla As Boolean = False
    Dim bCadastro As Boolean = False
    Dim bSaiBoolean As Boolean = True
    Public bTipo As Boolean = True
    Public bMilha As Boolean = False
    Public bLimite As Boolean = False
    ''' <summary>
    ''' Decimal is a value type, so assigning Nothing yields 0D. The field starts at zero, not at an
    ''' unset marker.
    ''' </summary>
    Public _dLimite As Decimal = Nothing

    '---- Variaveis de Execução/Comando
    Dim oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Each New here creates one instance per form, before InitializeComponent runs.
    ''' </summary>
    Dim oFile As New Auxiliares.SFiles
    Dim oAdo As New Conexao.ADOSeven.GenericSql

    Dim oValores As New ClassComun.VlrStruct
    Dim oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' Declared without New, so it stays Nothing until assigned elsewhere in the class. Any use
    ''' before that assignment throws NullReferenceException.
    ''' </summary>
    Dim oPesquisa As Conexao.PesquisaSql
    Dim oData As New Auxiliares.Data
    Dim oFuncao As New TorneRia.SFuncoes

    Public cConvenio As Char = "O"c
    ''' <summary>
    ''' Integer field with no initializer, so it starts at 0.
    ''' </summary>
    Private _iDep As Integer

#End Region

    ''' <summary>
    ''' InitializeComponent creates the controls and assigns them to the WithEvents fields above.
    ''' Any code that touches a control must run after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
