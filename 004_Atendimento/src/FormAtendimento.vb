' Holds the state of a Windows Forms sales-quote form as one part of a partial class: the Dispose
' override, the fields the form's other parts share, and the constructor. Fields with New
' initializers are instance objects built with each form, while the others start as Nothing, False
' or zero until other code assigns them. The public fields are the ones outside code can read or
' set on the form.
Imports Auxiliares
Imports Conexao.ADOSeven
Imports System.IO
Imports Atendimento.FormInfo
Imports Identificacao
Imports PBM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form still releases its handle and controls even if
        ' disposing the component container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, not from the
            ' finalizer path (disposing False). components stays Nothing when no container was
            ' ever created, so the check avoids a null call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    Dim _oComandoLocal As New Conexao.GenericCommand
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' Unlike the fields above, this one and _oIdeCliente get no object here, so they stay Nothing
    ''' until assigned and must be checked before use.
    ''' </summary>
    Dim _oBrowser As Almevik.Formbrowser

    Dim _oIdeCliente As FormCli010
    Dim _oMsg As New Auxiliares.FrmShowAlert

    ''' <summary>
    ''' None of these flags is initialized, so every one starts as False for each new form.
    ''' </summary>
    Dim _bAlt As Boolean
    Dim _bConfirmaPbm As Boolean
    Dim _bCartaoOrcamento As Boolean
    Dim _bCarregado As Boolean
    Dim _bCancelClose As Boolean
    Dim _bEndDep As Boolean
    Dim _bEntrega As Boolean
    Dim _bF4 As Boolean
    Dim _bF6 As Boolean
    Dim _bF7 As Boolean
    Dim _bF8 As Boolean
    Dim _bF10 As Boolean
    Dim _bFixaPromo As Boolean
    Dim _bIdentificaClien As Boolean
    Dim _bTrunca As Boolean
    Dim _bTroca As Boolean
    Dim _bSobrepoeDescCli As Boolean
    Dim _bDebug As Boolean
    Dim _bDigitaQtd As Boolean
    Dim _bSemEstoque As Boolean
    Dim _bCalcTroca As Boolean
    Dim _bDescCusto As Boolean
    Dim _bPagamento As Boolean
    Dim _bExiste As Boolean
    Dim _bSemEstPsi As Boolean
    Dim _bPrazoPagto As Boolean
    Dim _bPrazoEntrega As Boolean
    Dim _bTecnica As Boolean
    Dim _bAlteracaoValor As Boolean
    Dim _bAutori As Boolean
    Dim _bCartaoNovo As Boolean
    Dim _bAltProdVen As Boolean


    Dim _strInfo As Info

    Dim _drProd As DataRow
    Dim _drPromocao As DataRow
    Dim _drPrdPromo As DataRow
    Dim _dgvTroca As New DataGridView
    Dim _dgvBkp As New DataGridView
    Dim _dtReceita As New DataTable
    Dim _dtF3 As New DataTable
    Dim _dtPagamento As New DataTable
    Dim _dtCartao As New DataTable
    Dim _dtCheque As New DataTable
    Dim _dtCrediario As New DataTable
    Dim _dtUsuario As New DataTable

    ''' <summary>
    ''' These start as empty strings rather than Nothing, so string comparisons and concatenation
    ''' work on them before any assignment.
    ''' </summary>
    Dim _sPath As New String(String.Empty)
    Dim _sComanda As New String(String.Empty)
    Dim _sVenda As New String(String.Empty)
    Dim _sBarra As New String(String.Empty)
    Dim _sDescLinha As New String(String.Empty)
    Dim _sOnline As New String(String.Empty)
    Dim _sAlteraValorInf As New String(String.Empty)
    Dim _sAltProdVen As New String(String.Empty)
    Dim _strBarra As Almevik.ProPublicas.Barra

    Dim _strEntrega As New Almevik.ClassEstrutura.TB_ENTREGAS
    Dim _strOrcamento As New Almevik.ClassEstrutura.TB_ORCAMENTOS
    Dim _strOrcPbm As New Almevik.ClassEstrutura.TB_ORCAMENTO_PBM
    Dim _strItensOrc As New Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO
    Dim _strItensRec As New Almevik.ClassEstrutura.TB_ITENS_RECEITA

    ''' <summary>
    ''' These are public, so other code can read or set them directly on the form, for example to
    ''' pass in the vendor, terminal and logon rows. _sTipo has no initializer and starts as
    ''' Nothing.
    ''' </summary>
    Public _bFecha As Boolean
    Public _bPesquisa As Boolean
    Public _drVendedor As DataRow
    Public _drTerminal As DataRow
    Public _drLogon As DataRow
    Public _sTipo As String

    Dim _strRetornoDesc As New Almevik.Desconto.strRetorno

    Dim _ReadFileImprimir As StreamReader
    Dim _iVias As Integer
    Dim _iRec As Integer
    Dim _iColImpressao As Integer

    ''' <summary>
    ''' Decimals without initializers start at zero.
    ''' </summary>
    Dim _dQtdConfig As Decimal
    Dim _dValorConfig As Decimal

    Dim _dDescEcf As Decimal
    Dim _dDescMargem As Decimal
    Dim _dTroco As Decimal

    Dim _EnumTipoDesconto As Almevik.Desconto.TipoDesconto
    ' The item grid's columns (FuncoesClass.Desenhar) under the names the quote's closing reads.
    Private Const FaturarReceita As Integer = 7
    Private Const VlrVenda As Integer = Almevik.ProProdutos.TabOrcamento.Venda
    Private Const Quanti As Integer = Almevik.ProProdutos.TabOrcamento.Qtd
    Private Const ValorColumn As Integer = Almevik.ProProdutos.TabOrcamento.VlrTotal
    Private Const PerDesc As Integer = Almevik.ProProdutos.TabOrcamento.PerDescT
    ''' <summary>
    ''' Unlike the integer column indexes above, these three constants address grid columns by name.
    ''' </summary>
    Private Const ColVlrAcresc As String = "VLR_ACRESCIMO"
    Private Const ColVlrFrete As String = "VLR_FRETE"
    Private Const ColVlrSeguro As String = "VLR_SEGURO"
    Dim _strPbmAut As New PBM.ClassPBM.ConfirmacaoAutorizacao
    Dim _frmPag As New FormPagamentoPix
    Dim _oLogin As New Conexao.FormLogSql
    Dim _strFidel As New FuncoesClass.DadosFidelidade

    ''' <summary>
    ''' VB runs the field initializers before the rest of this body, so objects such as _oAdo and
    ''' _frmPag already exist when InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
