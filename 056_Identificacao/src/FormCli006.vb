' Declares the controls and working state of a Windows form whose layout is built by
' InitializeComponent. The form holds data-access and command helpers, an alert form, a FormPremio
' instance and string and flag fields. Two shared fields keep their values across every instance
' of the form.
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormCli006
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' list throws.
        Try
            ' Managed components are released only when disposing is True, and only if the
            ' component container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pc_acrescLabel As System.Windows.Forms.Label
    Friend WithEvents jurosdiaLabel As System.Windows.Forms.Label
    Friend WithEvents dspDiaLabel As System.Windows.Forms.Label
    Friend WithEvents nr_carencLabel As System.Windows.Forms.Label
    Friend WithEvents dspcarLabel As System.Windows.Forms.Label
    Friend WithEvents dt_vencLabel As System.Windows.Forms.Label
    Friend WithEvents dspFecLabel As System.Windows.Forms.Label
    Friend WithEvents percent2Label As System.Windows.Forms.Label
    Friend WithEvents pc_pgtdpLabel As System.Windows.Forms.Label
    Friend WithEvents faturarLabel As System.Windows.Forms.Label
    Friend WithEvents empLimLabel As System.Windows.Forms.Label
    Friend WithEvents limiteLabel As System.Windows.Forms.Label
    Friend WithEvents id_dscLabel As System.Windows.Forms.Label
    Friend WithEvents percentLabel As System.Windows.Forms.Label
    Friend WithEvents pc_dscLabel As System.Windows.Forms.Label
    Friend WithEvents descontoLabel As System.Windows.Forms.Label
    Friend WithEvents ds_prmLabel As System.Windows.Forms.Label
    Friend WithEvents nr_tabLabel As System.Windows.Forms.Label
    Friend WithEvents promocaoLabel As System.Windows.Forms.Label
    Friend WithEvents empSldLabel As System.Windows.Forms.Label
    Friend WithEvents empDebLabel As System.Windows.Forms.Label
    Friend WithEvents saldoLabel As System.Windows.Forms.Label
    Friend WithEvents debitoLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' This is the only TextBox among these declared controls; all the others are labels.
    ''' </summary>
    Friend WithEvents clienteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents clienteLabel As System.Windows.Forms.Label
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Instance field initializers run before the constructor body, so these helper objects exist
    ''' before InitializeComponent builds the controls.
    ''' </summary>
    Dim _oADO As New Conexao.ADOSeven.GenericSql

    Dim _oComando As New Conexao.GenericCommand

    Dim _oData As New Auxiliares.Data
    Dim _oMsg As New Auxiliares.FrmShowAlert
    ''' <summary>
    ''' A new FormPremio is created with each instance of this form, whether or not it is ever
    ''' shown.
    ''' </summary>
    Private _frmMilhas As New FormPremio
    Public oPub As New TorneRia.publica

    Private _sTitle As String
    Public _bNota As Boolean = False
    Public _bSair As Boolean = False
    Dim sIniOnline As String = "S"
    Private sSaldo As String = String.Empty
    Private sBackup As String = String.Empty
    Dim _sOnline As String = String.Empty
    ''' <summary>
    ''' The integer 0 converts implicitly to False, so the flag starts as False.
    ''' </summary>
    Dim _bLimite As Boolean = 0
    Dim cMilhas As Char = "N"
    Dim dMilhas As Decimal = -1

    Private _tpConexao As Auxiliares.Auxiliar.TipoConexao

    ''' <summary>
    ''' Shared fields have one copy for all instances, so a value set by one form instance is seen
    ''' by the next.
    ''' </summary>
    Private Shared codClienteString As String = String.Empty
    Private Shared _sTipo As String = String.Empty

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
