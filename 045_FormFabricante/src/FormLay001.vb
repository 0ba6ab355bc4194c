' Declares a Windows Forms window with FTP connection fields, a timer interval, a path, and radio
' buttons that choose a record kind and a transport. It also holds per-instance command, SQL,
' table and flag state for the form's logic. The constructor must build the controls before any of
' that state is used, and Dispose releases the designer component container before the base form.
Imports Auxiliares.SMessages
Imports System.Drawing.Text
Imports Auxiliares.Auxiliares
Imports Conexao.SQLSERVER
Imports Almevik.Escolher
Imports Auxiliares.Funcoes
Imports Conexao

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormLay001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls with Handles clauses.
    ''' </summary>
    Friend WithEvents F8Button As System.Windows.Forms.Button
    Friend WithEvents ExcluirButton As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents FtpSenhaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FtpTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FtpLabel As System.Windows.Forms.Label
    Friend WithEvents ArquivoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents PromocaoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PrecoRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SaidaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EntradaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RegistroLabel As System.Windows.Forms.Label
    Friend WithEvents UsuarioTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents CaminhoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TimerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents PassiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents WSRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FtpRadioButton As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Public so a caller can set the manufacturer code before showing the form; it starts empty.
    ''' </summary>
    Public ManufacturerCode As String = String.Empty

    ''' <summary>
    ''' Each form instance gets its own command, SQL helper and tables, so two open forms do not
    ''' share query state.
    ''' </summary>
    Dim _oComando As New GenericCommand
    Dim _sql As New ADOSeven.GenericSql
    Dim _dtReg As New DataTable
    Dim _dtDelete As New DataTable
    Dim _auxTable As New DataTable
    Dim _drEmail As DataRow
    Dim _drFtp As DataRow

    Dim _sEmail As String
    Dim _sFtp As String
    ''' <summary>
    ''' Starts at zero for each new form.
    ''' </summary>
    Dim _iQtaRegistro As Integer = 0

    Dim _bVerifica As Boolean
    Dim _auxFlag As Boolean
    Dim _bFinaliza As Boolean

    Dim _sModifica As String = New String(CType(String.Empty, Char()))
    Dim _auxText As String = New String(CType(String.Empty, Char()))

    Dim _oMensagem As New SMessages
    Dim _oVerifica As New FormVerifica

    Dim _sTipo As String = String.Empty

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents control fields stay Nothing until
    ''' it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when no container-owned component was created, so the check
            ' avoids a null call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this sits in Finally, the base form is still disposed even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
