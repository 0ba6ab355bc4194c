' Declares a Windows Forms form as a designer-generated partial class: control fields, helper
' objects from the Auxiliares, Conexao and TorneRia namespaces, and per-instance flags, counters,
' strings and lists. The constructor calls InitializeComponent so the controls exist before other
' code uses them, and Dispose releases the designer's component container along with the base
' form.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormLay002
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer registered nothing that needs a container, so
        ' the check avoids a NullReferenceException; it is skipped when disposing is False because
        ' managed objects must not be touched from a finalizer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, so the base Form always frees its window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses; assigning
    ''' a new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents DriveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ArquivoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DriveLabel As System.Windows.Forms.Label
    Friend WithEvents ArquivoLabel As System.Windows.Forms.Label
    Friend WithEvents TabelaPanel As System.Windows.Forms.Panel
    Friend WithEvents RespostanaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RespostasimRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TabelaLabel As System.Windows.Forms.Label
    Friend WithEvents EntradaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LayoutLabel As System.Windows.Forms.Label
    Friend WithEvents DataComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents xLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HorarioComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HorarioLabel As System.Windows.Forms.Label
    Friend WithEvents SaidaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SimExtRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NaoExtRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ArquivoExternoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ParametroTextBox As System.Windows.Forms.TextBox

#Region "Variáveis"
    ''' <summary>
    ''' These initializers run once per form instance, after the base Form constructor and before
    ''' the constructor body, so the helpers already exist when InitializeComponent runs.
    ''' </summary>
    Private oFuncao As New TorneRia.SFuncoes
    Dim ajeita As New Auxiliares.Auxiliar
    Private oFORMAT As New Auxiliares.SStrings
    Dim objini As New Auxiliares.VarInis
    Dim objFIL As New Auxiliares.SFiles
    Dim oADOGeneric As New Conexao.ADOSeven.GenericSql
    Dim oComando As New Conexao.GenericCommand
    Dim lMsg As New Auxiliares.FrmShowAlert
    Dim oUtil As New Conexao.Util
    Dim del As Boolean = False
    Dim fecha As Boolean = False
    Dim pfase As Boolean = False
    Dim sfase As Boolean = False
    Dim tfase As Boolean = False
    Dim exist As Boolean = False
    Dim cont As Integer = 0
    Dim despreza As Integer = 0
    Dim indice As Integer = 0
    Dim x As Integer = 0
    ''' <summary>
    ''' Read once when the form is created, so it holds the executable's startup folder at that
    ''' moment.
    ''' </summary>
    Dim arq As String = Application.StartupPath
    Dim sCampo As New String("")
    Dim sCep As New String("")
    Dim sCodigo As New String("")
    Dim sConteudo As New String("")
    Dim sCpf As New String("")
    Dim sData As New String("")
    Dim sDataAdmissao As New String("")
    Dim sDesprezalinha As New String("")
    Dim sEndereco As New String("")
    Dim sEstado As New String("")
    Dim sExistente As New String("")
    Dim sGrupo As New String("")
    Dim sLimite As New String("")
    Dim sMun As New String("")
    Dim sNome As New String("")
    Dim sObs As New String("")
    Dim sChaves As New String("")
    Dim sSetor As New String("")
    Dim svalores As New String("")
    Dim sSecao As New String("")
    Dim sTelefone As New String("")
    Dim sTp As New String("")
    Dim sTipo As New String("")
    Dim sVerifica As New String("")
    Dim sTotaliza As New String("")
    ''' <summary>
    ''' Shared, so every instance of the form and other classes see one row without needing an
    ''' instance; whichever code assigns it last wins.
    ''' </summary>
    Public Shared drClien As DataRow
    Dim armazena As New ArrayList
    Dim consu As New ArrayList
    Dim lerlist As New ArrayList
    Dim oData As New Auxiliares.Data
#End Region

    ''' <summary>
    ''' Code added here that touches a control has to come after InitializeComponent, because the
    ''' control fields are Nothing until it runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
