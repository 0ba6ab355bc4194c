' Holds the state of a partial form class: public fields for callers to set (_sCodLoja,
' _bFechaInv, _bManual), data tables, helper objects and a backup thread, plus a constructor that
' just builds the form.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class FormInv001
    Public _sCodLoja As String
    Public _bFechaInv As Boolean
    Public _bManual As Boolean
    Dim _bSel As Boolean
    Dim _dtInvPrd As DataTable
    Dim _dtInv As DataTable
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oCommando As New Conexao.GenericCommand
    Dim _oData As New Auxiliares.Data
    Dim _oGrava As New Auxiliares.SFiles
    Dim _iSel As Integer
    Dim _iPage As Integer
    Dim _dsLote As New DataSet
    Dim _sOrder As String
    Dim _strDados As New strItensMov
    Dim _oMsg As New Auxiliares.FrmShowAlert
    Dim _strDado As New StrEstoque

    Dim _sNroInv As String
    Dim _sLinha As New String("")
    Dim _sImprimir As New String("")
    Dim _sDataMov As New String("")
    Dim _TelaVenc As New Almevik.FormPrVcto
    Dim _bAlt As Boolean
    Dim _bDiferenca As Boolean
    Dim _bSalva As Boolean
    Dim _bGravouItens As Boolean
    Dim _bBkpManual As Boolean

    ''' <summary>
    ''' The thread is created along with the field but not started here; a Thread can be started
    ''' only once.
    ''' </summary>
    Dim _thBackup As New Thread(AddressOf Backup)
    Dim _dtBkp As New DataTable

    ''' <summary>
    ''' The field initializers above run before InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
