' Holds the designer-managed half of the form: its control fields, its working state, a
' constructor and disposal. The constructor runs InitializeComponent before anything else. The
' private helper, table and message objects are created with each form instance, since field
' initialisers run before the constructor body. Dispose releases the components container and then
' hands off to the base Form.
Imports Conexao.ADOSeven
Imports Conexao
Imports Auxiliares
Imports System.ComponentModel
Imports Almevik

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormLay00
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so handlers in the class can bind to these controls with Handles
    ''' clauses; each field is Nothing until assigned.
    ''' </summary>
    Friend WithEvents F8Button As Button
    Friend WithEvents ExcluirButton As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents FtpSenhaTextBox As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents FtpTextBox As TextBox
    Friend WithEvents FtpLabel As Label
    Friend WithEvents ArquivoTextBox As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents PromocaoRadioButton As RadioButton
    Friend WithEvents PrecoRadioButton As RadioButton
    Friend WithEvents SaidaRadioButton As RadioButton
    Friend WithEvents EntradaRadioButton As RadioButton
    Friend WithEvents RegistroLabel As Label
    Friend WithEvents UsuarioTextBox As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents CaminhoTextBox As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents TimerTextBox As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents PassiveCheckBox As CheckBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents WSRadioButton As RadioButton
    Friend WithEvents FtpRadioButton As RadioButton

    ''' <summary>
    ''' Public and initialised empty, so reading it before any assignment yields an empty string
    ''' rather than Nothing.
    ''' </summary>
    Public ManufacturerCode As String = String.Empty
    Dim _oComando As New GenericCommand()
    Dim _sqlAccess As New GenericSql
    Dim _dtReg As New DataTable
    Dim _dtDelete As New DataTable
    Dim _lineTable As New DataTable
    Dim _drEmail As DataRow
    Dim _drFtp As DataRow
    Dim _sEmail As String
    Dim _sFtp As String
    ''' <summary>
    ''' The counter starts at zero, and the Boolean flags below start False by default.
    ''' </summary>
    Dim _iQtaRegistro As Integer = 0
    Dim _bVerifica As Boolean
    Dim _accepted As Boolean
    Dim _bFinaliza As Boolean
    ''' <summary>
    ''' New String("") produces an empty string, the same value as String.Empty.
    ''' </summary>
    Dim _sModifica As New String("")
    Dim _rangeAccumulator As New String("")
    Dim _oMensagem As New SMessages
    Dim _oVerifica As New FormVerifica
    Dim _sTipo As String = String.Empty

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container may be Nothing, so it is checked first; when disposing is
            ' False, managed objects are left untouched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base Form still disposes even if releasing the components
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
