' Holds the state shared by the parts of the FormCpa011 form: data tables and datasets, database
' command and SQL helper objects, alert and message helpers, fonts, and string fields that start
' empty. The constructor builds the designer controls, and Dispose releases the designer's
' component container before the base form's resources.
Imports Conexao.ADOSeven
Imports Conexao
Imports Almevik.ProPublicas
Imports Auxiliares.Dialogos
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary
Imports Almevik
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Auxiliares
Imports Auxiliares.Conversoes
Imports CpaMan001.mensagens
Imports CpaMan001.FuncoesNotas
Imports CpaMan001.Prencripta
Imports Almevik.ProEstoque
Imports Almevik.Format
Imports Auxiliares.FuncaoData
Imports CpaMan001.BuscarNota
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

    Private dtProduto As New DataTable
    Private oComando As New GenericCommand
    Private _adoSql As New GenericSql
    Private oFuncao As New Almevik.ProPublicas
    Private oMsg As New Auxiliares.FrmShowAlert
    Private oData As New Auxiliares.Data
    Private _differs As Boolean = True
    Private oFont As New Font("Arial", 8, FontStyle.Bold)
    Private _oMsg As New Auxiliares.FrmShowAlert
    Private _oComando As New Conexao.GenericCommand
    Private _historyAdo As New Conexao.ADOSeven.GenericSql
#End Region

    Private _sHist As String = String.Empty
    Private _purchaseHistoryData As New DataSet
    Private oVenc As New Almevik.FormPrVcto
    Private dtNotaProd As New DataTable
    Private strProd As New strProduto
    Public strNota As New DadoNota
    Private oAlerta As New Auxiliares.SMessages
    Private oBrowser As New Almevik.FormbrowsePrd
    Private dtEmpbas As New DataTable
    Private dtDup As New DataTable
    Private dsLote As New DataSet
    Private oFontMin As New Font("Arial", 8, FontStyle.Bold)
    Private iSeq As Integer = -1
    Private frmCfop As New FormCfop001
    ''' <summary>
    ''' Each name in this list gets its own new empty string, not one shared instance.
    ''' </summary>
    Private sDiretorio, sArquivo, sInfoLote, sSubs, _cnpj, sCfop, sPedido, _manufacturerCode, _relatedCode, sDtNota As New String(String.Empty)
    ''' <summary>
    ''' Built once, when the form object is created, so later changes to the path or user are not
    ''' picked up.
    ''' </summary>
    Private sRestore As String = Almevik.ProPublicas.sPathArq & "MAN" & Almevik.ProPublicas.sUser & ".rst"
    Private _oData As New Auxiliares.Data

    ''' <summary>
    ''' Field initializers run before this body, so every field above already exists when the
    ''' designer controls are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed even if disposing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer

End Class
