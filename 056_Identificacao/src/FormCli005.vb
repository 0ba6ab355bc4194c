' Holds the designer-managed half of a Windows Forms form: the controls it shows, its Dispose
' logic, and the helper objects and flags its code works with. The constructor runs
' InitializeComponent, and Dispose releases the component container before the base form. The
' controls are WithEvents, so Handles clauses in this class can bind to their events. Two fields
' are Shared and so are common to every instance of the form; the rest belong to each instance.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports TorneRia
Imports System.Windows.Forms.Control
Imports System.Data.SqlClient
Imports Almevik
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The control fields are declared without New, so they hold Nothing until assigned; code that
    ''' reads them in a constructor belongs after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form's Dispose run even if disposing the container throws.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched, so the container is released only on an explicit
            ' Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents nr_faxTextBox As TextBox
    Friend WithEvents grupoLabel As Label
    Friend WithEvents grupoComboBox As ComboBox
    Friend WithEvents contatoLabel As Label
    Friend WithEvents contatoTextBox As TextBox
    Friend WithEvents inscr_estLabel As Label
    Friend WithEvents nr_doc2TextBox As TextBox
    Friend WithEvents docLabel As Label
    Friend WithEvents nr_docTextBox As TextBox
    Friend WithEvents tipoLabel As Label
    Friend WithEvents setorLabel As Label
    Friend WithEvents setorComboBox As ComboBox
    Friend WithEvents f3Button As Button
    Friend WithEvents f5Button As Button
    Friend WithEvents F6Button As Button
    Friend WithEvents f7Button As Button
    Friend WithEvents f8Button As Button
    Friend WithEvents f9Button As Button
    Friend WithEvents f12Button As Button
    Friend WithEvents tipo_cliLabel As Label
    Friend WithEvents dt_incLabel As Label
    Friend WithEvents HEMeio2Label As Label
    Friend WithEvents VSuperiorLabel As Label
    Friend WithEvents VMeioLabel As Label
    Friend WithEvents VMeioFimLabel As Label
    Friend WithEvents HDMeio2Label As Label
    Friend WithEvents VMeio2FimLabel As Label
    Friend WithEvents VInferiorFimLabel As Label
    Friend WithEvents tpDocComboBox As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents nro_imovelTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents tpContComboBox As ComboBox
    Friend WithEvents dt_nscMaskedTextBox As MaskedTextBox
    Friend WithEvents onlineLabel As Label
    Friend WithEvents nr_DDDTextBox As TextBox
    Friend WithEvents PrintDocument1 As Printing.PrintDocument
    Friend WithEvents SexoComboBox As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents MilhagemCheckBox As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents CartaoTextBox As TextBox

    ''' <summary>
    ''' These field initializers run on every construction before the constructor body, so each form
    ''' instance gets its own helper objects.
    ''' </summary>
    Private _oADO As New GenericSql
    Private _oComando As New GenericCommand
    Private _oData As New Auxiliares.Data
    Private _oMsg As New FrmShowAlert

    Private _frmMilhas As New FormPremio

    Public oPub As New publica

    ''' <summary>
    ''' Shared, so a value set by one open instance is seen by every other instance and outlives the
    ''' form that set it.
    ''' </summary>
    Private Shared codClienteString As String = String.Empty

    Private Shared _sTipo As String = String.Empty

    Private _sTitle As String

    Public _bNota As Boolean = False

    Public _bSair As Boolean = False

    ''' <summary>
    ''' Without an initializer this starts as False, like the other Boolean flags, and callers can
    ''' set it directly.
    ''' </summary>
    Public _bNovoCliente As Boolean

    Private sIniOnline As String = "S"
    Private sSaldo As String = String.Empty

    Private sBackup As String = String.Empty

    Private _sTipoFide As String = String.Empty

    Private _sCep As String = String.Empty

    Private _bLimite As Boolean = False

    Private _bFidelidade As Boolean = False

    Private cMilhas As Char = "N"c

    ''' <summary>
    ''' Starts at -1, a value distinct from any zero stored later.
    ''' </summary>
    Private dMilhas As Decimal = -1

    Private _sEnderecoDependente As String = "N"

    ''' <summary>
    ''' Uninitialized, so it holds the enumeration's zero value until assigned.
    ''' </summary>
    Private _tpConexao As Auxiliares.Auxiliar.TipoConexao

    Public _sChamada As String = ""


    Public _sOnline As String = String.Empty

End Class
