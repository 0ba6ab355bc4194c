' Holds the state of the FormRecPen form: helper objects for commands, SQL and messages, datasets
' and tables, child forms, and string and integer fields shared by every part of this partial
' class. The constructor builds the designer controls, and Dispose releases the designer component
' container before the base form cleans up.
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Auxiliares.Data
Imports Auxiliares.ConversionHelper

Imports XmlDown
Imports System.Data.SqlClient

Imports CpaRec001.FormRecPen
Imports CpaRec001.ClassComando

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

#Region "Desenvolvimento"
    ''' <summary>
    ''' Every field with an initializer is created when the form is constructed, before the
    ''' InitializeComponent call in New runs, so each form instance gets its own helpers, tables and
    ''' child forms.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oComandoFiscal As New GenericCommand
    Private _oAdo As New GenericSql
    Private _oAlerta As New SMessages
    Private _oMsg As New FrmShowAlert
    Private _oData As New Data
    Private _oBrowser As New Almevik.FormbrowsePrd
    Private _dsPedido As New DataSet
    Private _dsLote As New DataSet
    Private _dtEmpbas As New DataTable
    Private _dtDup As New DataTable
    Private _dtTrib As New DataTable
    Private _dtNcm As New DataTable
    Private _frmDown As New FormDown
    Private _oFontMin As New Font("Arial", 8, FontStyle.Bold)
    ''' <summary>
    ''' Starts at -1, which lies outside any zero-based index, while _iPosicao starts at 0.
    ''' </summary>
    Private _iRow As Integer = -1
    Private _iPosicao As Integer = 0
    Private _oFrmSel As New FormPedido
    Private _oVenc As New Almevik.FormPrVcto
    Private _oFrmLojas As New Almevik.FormLoja
    Private _frmCfop As New FormCfop001
    Private _frmValores As New FormValores
    Private _frmLogin As New FormLogSql
    Private _sDiretorio As New String("")
    Private _sArquivo As New String("")
    Private _sSubs As New String("")
    Private _sCfop As New String("")
    Private _sPedido As New String("")
    Private _sCodLoja As New String("")
    Private _sDscLoja As New String("")
    Private _sTabela As New String("")
    Private _sTela As New String("")
    Private _sSomaIpi As New String("")
    Private _sDebitaIcms As New String("")
    Private _sGetData As New String("")
    Private _sQtd As New String("")
    Private _slote As New String("")
    Private _sAux As New String("")
    Private _ProdDig As New String("")
    Private _sDebug As New String("")
    Private _sRestore As New String("")
    Private _sTimer As New String("")
    Private _sCustoPon As New String("")
    Private _sCfopBon As New String("")
    Private _sCadastro As New String("")
    Private _sProdNcm As New String("")
    ''' <summary>
    ''' These four fields are Public, so code outside the form can read and set them directly.
    ''' </summary>
    Public _strNota As New DadosNota
    Public _sCodFab As New String("")
    Public _sNroPed As New String("")
    Public _sDtNota As New String("")
    Private _iDuplicata As Integer = 1
    Private _itens As New Produtos
    Private _Nota As New Nota
    Private _strValores As New ClassComando.ValorCadastro

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is disposed only when disposing is True and the designer has
        ' created it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on every path, including finalization, so the form's own resources
        ' are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

End Class
