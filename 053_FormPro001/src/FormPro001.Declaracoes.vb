' Holds this form's per-instance state: empty tables and strings, plus helper objects and child
' forms built together with each FormPro001.
Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Private _iLoja As Integer = 0

    ''' <summary>
    ''' Each DataTable starts empty rather than Nothing, so reading its rows before a query fills it
    ''' gives zero rows, not a null reference.
    ''' </summary>
    Private _objtable As DataTable = New DataTable()

    Private _dtEmpbas As DataTable = New DataTable()

    Private _dtPesquisa As DataTable = New DataTable()

    Private _sTabela As String = String.Empty

    Private _sTela As String = String.Empty

    Private _sData As String = String.Empty

    Private _sCodFab As String = String.Empty

    Private _sCodAux As String = String.Empty

    Private _dtOperacao As DataTable = New DataTable()

    Private _oData As New Auxiliares.Data

    Private _oMsg As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert

    Private _frmSl001 As Almevik.Formsl001 = New Almevik.Formsl001

    Private _objSel As Sel001.FrmSel001 = New Sel001.FrmSel001

    Private _oComando As Conexao.GenericCommand = New Conexao.GenericCommand

    Private _oAdo As Conexao.ADOSeven.GenericSql = New Conexao.ADOSeven.GenericSql

    Private _oUtil As Conexao.Util = New Conexao.Util

    Private _frmCadtab As FormTab001.AlterForm = New FormTab001.AlterForm()

    Private _frmKit As FormKit001 = New FormKit001()

    Private _frmLoja As Almevik.FormLoja = New Almevik.FormLoja

    Private _frmInfo As Almevik.FormInfo = New Almevik.FormInfo

    ''' <summary>
    ''' Public, so code outside the class can read or set it; it starts as an empty string.
    ''' </summary>
    Public _sCodLoja As String = String.Empty

    Public _sDscLoja As String = String.Empty

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal; on a finalizer pass, where
            ' disposing is False, managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, the base Form still disposes even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
