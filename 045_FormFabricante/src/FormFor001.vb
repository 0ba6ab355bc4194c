' Declares the state of a Windows Forms dialog: designer controls, public flags, helper objects
' and data tables created with the form, and one-letter code constants. The constructor builds the
' controls through InitializeComponent, and Dispose releases the designer container before the
' base form.
Imports Conexao.ADOSeven
Imports Conexao

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormFor001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ParamEnviarTextBox As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents ParamReceberTextBox As TextBox

    Public _bProd As Boolean = False
    Public _bPessoas As Boolean = False

    ''' <summary>
    ''' These helpers are created by field initializers, so they exist before InitializeComponent
    ''' runs in the constructor.
    ''' </summary>
    Private _oComando As New GenericCommand()
    Private _productSearchForm As New Almevik.Formsl001()
    Private _drFabricante As DataRow = Nothing
    Private _database As New GenericSql
    Private _dtTable As New DataTable
    Private _dtEmpbas As New DataTable()
    Private _oBrowser As New Almevik.FormbrowsePrd()

    Private _sTela As String = String.Empty
    Private _sTabela As String = String.Empty
    Private _zipCode As String = String.Empty
    Private _oMsg As New Auxiliares.FrmShowAlert
    Private _oData As New Auxiliares.Data
    Private bShow As Boolean

    Private Const FABRICANTE As String = "A"
    Private Const Distribuidora As String = "D"
    Private Const Fornecedor As String = "F"
    Private Const Outros As String = "O"
    Private Const Revenda As String = "R"
    Private Const Transportadora As String = "T"

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' With disposing False, only the base call runs, and a Nothing container is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
