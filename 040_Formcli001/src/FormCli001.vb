' Holds the designer-side part of the FormCli001 window: disposal of its component container, the
' controls it exposes with events, and the state the form's other parts share. Shared fields hold
' single instances of other forms and data tables common to every FormCli001 instance, while the
' other flags and values belong to each instance.
Imports Conexao.ADOSeven
Imports TorneRia.publica
Imports System.Windows.Forms
Imports Microsoft.Reporting.WinForms
Imports Microsoft.VisualBasic.ControlChars
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormCli001
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on explicit disposal, not from a finalizer, and may be
        ' Nothing when the form has no components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form is disposed in every case, after the container.
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DiasBackupTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AtivoLabel As System.Windows.Forms.Label
    Friend WithEvents DDDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OnlineLabel As System.Windows.Forms.Label
    Friend WithEvents OnLineTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MilhagemCheckBox As CheckBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents AlteracaoLabel As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents FemininoRadioButton As RadioButton
    Friend WithEvents MasculinoRadioButton As RadioButton
    Friend WithEvents SexoLabel As Label
    Friend WithEvents LabelTracoIE As Label

    ''' <summary>
    ''' Shared initializers run once for the type, so these form instances are created with the
    ''' class and used by every FormCli001 instance.
    ''' </summary>
    Private Shared frmSl004 As TorneRia.Formsl004 = New TorneRia.Formsl004
    Private Shared frmRelcli As TorneRia.Formrelcli = New TorneRia.Formrelcli
    Private Shared frmClh001 As FormClh001 = New FormClh001
    Private Shared frmCliobs As Formcliobs = New Formcliobs
    Private Shared frmimprime As Formimprime = New Formimprime
    Private Shared frmLay002 As FormLay002 = New FormLay002
    Public Shared objTable As DataTable = New DataTable
    ''' <summary>
    ''' Unlike the Shared fields around them, bIden and bCgCpfBranco hold a separate value for each
    ''' form instance.
    ''' </summary>
    Public bIden As Boolean
    Public bCgCpfBranco As Boolean
    Public Shared drpesquisar As DataRow
    Public Shared _dtCliente As DataTable = New DataTable
    Public Shared bFecha As Boolean = False
    Public Shared sUser As String = String.Empty
    Private _bTab As Boolean
    Private bShow As Boolean
    Private msgDesc As MsgBoxResult
    Private msgSobr As MsgBoxResult
    Private _strCep As Auxiliares.Auxiliar.CEP
    Public strConexao As TorneRia.publica.DadosHost
    Private _drTRans As DataRow
End Class
