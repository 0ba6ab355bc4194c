' Declares the state of a Windows Forms checkout window, and creates and disposes the form. The
' constructor builds the controls through InitializeComponent, and Dispose releases the designer's
' component container before the base form cleans up. All remaining members are fields and
' constants. Most of them are per-instance and start empty, False, zero or Nothing, and they are
' filled in later by other methods of this partial class. Two TEF fields are Shared, so every open
' instance of the form sees the same values.
Imports System.Data
Imports System.IO
Imports System.IO.Directory
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports Almevik.Desconto
Imports Almevik.FuncoesClass
Imports System.Drawing.Printing
Imports Almevik.Cotacao
Imports Almevik.CodigoBarras
Imports Almevik.Formbrowser
Imports Almevik.FuncoesEstoque
Imports Almevik.Orcamento
Imports Almevik.Conversao
Imports Auxiliares.Teclado
Imports Identificacao
Imports PBM.ClassPBM
Imports TorneRia
Imports ClassSAT
Imports ImpressoraFiscal.Fiscal
Imports PBM
Imports clsTEF.clsComprovantesTEF
Imports ClassNota.Nota
Imports Quitacao
Imports Entregas
Imports ZenreRa
Imports System.Drawing.Bitmap
Imports Boleto
Imports clsBarrasQrCode
Imports Auxiliares.NomeDaImpressora
Imports Almevik.mensagem
Imports TorneRia.FuncoesLib
Imports TorneRia.Criptografia
Imports Administracao
Imports GeraPaf
Imports ImpressoraFiscal
Imports PDVVUF
Imports Conexao
Imports ClassPrint

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Building the controls here means every WithEvents control field points to a live control as
    ''' soon as the constructor returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form's own cleanup still runs if disposing the
        ' component container throws.
        Try
            ' Managed components are released only when called through Dispose(True), not from the
            ' finalizer. The null check covers a form whose designer created no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs on both the disposing and finalizing paths, so the base Form always frees
            ' its window handle and controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class attach to these controls. Replacing a
    ''' field's value moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents LogoLabel As System.Windows.Forms.Label
    Friend WithEvents PbmButton As System.Windows.Forms.Button
    Friend WithEvents PbmLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' This grid uses MyDataGridView rather than the standard DataGridView, so any code that uses
    ''' the grid depends on that type's behaviour.
    ''' </summary>
    Friend WithEvents ProdutoDataGridView As MyDataGridView
    Friend WithEvents LogoPictureBox As PictureBox
    Friend WithEvents Label11 As Label
    Friend WithEvents LabelPerDescCxDin As Label

    ''' <summary>
    ''' These helpers are created once per form instance by their initializers, before the
    ''' constructor body calls InitializeComponent.
    ''' </summary>
    Private _oAdo As New ADOSeven.GenericSql
    Private _oComandoLocal As New GenericCommand
    Private _oData As New Auxiliares.Data
    ''' <summary>
    ''' These start as Nothing and must be assigned before any member is used, or a
    ''' NullReferenceException follows.
    ''' </summary>
    Private _oBrowser As Formbrowser
    Private _oIdeCliente As FormCli010
    Private _oMsg As New FrmShowAlert
    Private _ReadFileImprimir As StreamReader
    Private oVendas As Auxiliares.Vendas
    ' The customer and dependants of the sale, as TorneRia.publica holds them.
    Private oPublica As TorneRia.publica
    ''' <summary>
    ''' Dim at class level declares a Private field. It stays Nothing until a list is assigned.
    ''' </summary>
    Dim oControles As List(Of Controles)
    Private lstArquivosNFe As List(Of String)
    ''' <summary>
    ''' Flags given an explicit False start the same as the uninitialized Boolean fields below,
    ''' because a Boolean field defaults to False anyway.
    ''' </summary>
    Private _bAlteracaoValor As Boolean = False
    Private _bCartaoOrcamento As Boolean = False
    Private _bCarregado As Boolean = False
    Private _bCancelClose As Boolean = False
    Private _bDescontoItem As Boolean = False
    Private _bDebug As Boolean = False
    Private _bErro As Boolean = False
    Private _bEcf As Boolean = False
    Private _bEndDep As Boolean = False
    Private _bF6 As Boolean = False
    Private _bF8 As Boolean = False
    Private _bF10 As Boolean = False
    Private _bFixaPromo As Boolean = False
    Private _bIdentificacaoCpf As Boolean = False
    Private _bReceitaIde As Boolean = False
    Private _bTrunca As Boolean = False
    Private _bSobrepoeDescCli As Boolean = False
    Private _bSemEstoque As Boolean = False
    Private _bCpvVinculado As Boolean = False
    Private _bDescCusto As Boolean = False

    Private _bGaveta As Boolean = False
    Private _bBloquearEventos As Boolean = False

    Private _bSemEstPsi As Boolean = False
    Private _bMesmoBco As Boolean
    Private _bTelaEntrega As Boolean
    Private _bPedAdic As Boolean
    Private _bObsAdic As Boolean
    Private _bPbmReceita As Boolean
    Private _bTecnica As Boolean
    Private bEmitiuFiscal As Boolean
    Private _bVerificou As Boolean
    Private _bF3Soma As Boolean
    Private _bAutori As Boolean
    Private _bEtiqueta As Boolean
    Private bFinaliza As Boolean
    Private _bHabF4 As Boolean
    Private _bHabF8 As Boolean

    ''' <summary>
    ''' Decimal fields start at 0 until code elsewhere sets them.
    ''' </summary>
    Private _dPDescCaixa As Decimal
    Private _dVDescCaixa As Decimal
    Private _dQtdConfig As Decimal
    Private _dValorConfig As Decimal
    Private _dDescEcf As Decimal
    Private _dDescMargem As Decimal
    Private _dForcaCpf As Decimal

    Private _dVlrDescTotalVenda As Decimal

    ''' <summary>
    ''' These DataRow references are Nothing until rows are looked up, so readers must check them
    ''' first.
    ''' </summary>
    Private _drProd As DataRow
    Private _drPromocao As DataRow
    Private _drPrdPromo As DataRow
    Private _drCgCpf As DataRow

    ''' <summary>
    ''' Both grids are built for each form instance and stay apart from the designer-built
    ''' ProdutoDataGridView.
    ''' </summary>
    Private _dgvTroca As New DataGridView
    Private _dgvBkp As New DataGridView

    ''' <summary>
    ''' Each DataTable starts with no columns and no rows, so code reading them must define the
    ''' schema or fill them first.
    ''' </summary>
    Private _dtReceita As New DataTable
    Private _dtICartao As New DataTable
    Private _dtPagto As New DataTable
    Private _dtCred As New DataTable
    Private _dtCrediarioAuxiliar As New DataTable

    Private _iValAntimicro As Integer
    Private _iValNormal As Integer
    Private _iValPsico As Integer

    ''' <summary>
    ''' Starting these at String.Empty instead of Nothing lets length checks and concatenation work
    ''' before a value is assigned.
    ''' </summary>
    Private _sComanda As String = String.Empty
    Private _sTerminal As String = String.Empty
    Private _sVenda As String = String.Empty
    Private _sInfProd As String = String.Empty
    Private _sBarra As String = String.Empty
    Private _sOnline As String = String.Empty
    Private _sManual As String = String.Empty

    Private _sDescLinha As String = String.Empty
    Private _sDespecial As String = String.Empty
    Private _sFidel As String = String.Empty
    Private _sPathFidel As String = String.Empty
    Private _sCodFidel As String = String.Empty
    Private _sMsgEconomiaCupom As String = String.Empty
    Private _sProdutoPertenceOrcamento As String = String.Empty
    Private _sDemoLabelFiscal As String = String.Empty

    Private _sAlteraValorInf As String = String.Empty
    Private _sEnderecoDependente As String = String.Empty
    Private _sDadosdoDependente As String = String.Empty
    Private _sSangria As String = String.Empty

    Private _sSsl As String = String.Empty

    Private _strDadosVda As TB_DADOS_VENDAS
    Private _strEntrega As TB_ENTREGAS
    Private _strOrcamento As TB_ORCAMENTOS
    Private _strOrcPbm As TB_ORCAMENTO_PBM
    Private _strVenda As TB_VENDAS
    Private _strItensOrc As TB_ITENS_ORCAMENTO
    Private _strItensRec As TB_ITENS_RECEITA
    Private _strItensMov As TB_ITENS_MOVIMENTACAO
    Private _strComissao As TB_ITENS_COMISSAO
    Private _strItensCtrl As TB_ITENS_CONTROLADO

    Private _strEncFiscal As EncerraCupom
    Private _strEstFiscal As EstAbreCupom
    Private _strEstPrdFiscal As EstProduto
    Private _strIdeFiscal As ImpressoraFiscal.Fiscal.Identificacao
    Private _strPrdFiscal As Item
    Private _strProdutoNota As List(Of NotaProduto)
    Private _strProdutoSat As List(Of ClassSAT.SAT.ProdutoSat)
    Private _strProdutoNfcE As List(Of ImpressoraFiscal.Nfce.ProdutoNfcE)
    ''' <summary>
    ''' The explicit Nothing initializers here and below give the same starting value as a field
    ''' with no initializer.
    ''' </summary>
    Private _strRetornoDesc As strRetorno = Nothing
    Private _strCfec As ClassSAT.SAT.RetornoSat
    Private _strImpressora As ClassSAT.SAT.ImpressoraSat
    Private _strVendaCfe As ClassSAT.SAT.VendaSat
    Private _strNfce As DadosNfcE = Nothing
    Private _strBarra As Barra

    Private _EnumTipoDesconto As TipoDesconto

    Private _iRec As Integer
    Private _iVias As Integer
    Private _iViasTrn As Integer

    Private _strPbmAut As ConfirmacaoAutorizacao = Nothing

    ''' <summary>
    ''' These fields are Public, so code outside the form can read or set them directly.
    ''' </summary>
    Public _bFecha As Boolean
    Public _bTotal As Boolean
    Public bShow As Boolean
    Public _bManual As Boolean = False

    Public _drCaixa As DataRow
    Public _drVendedor As DataRow

    ''' <summary>
    ''' Being Shared, the TEF object and its list of returned receipts belong to the class rather
    ''' than one window, so every instance reads and overwrites the same values.
    ''' </summary>
    Public Shared _oTEF As clsTEF.clsTEF
    Public Shared _lstTEFRET As List(Of clsTEF.clsRetornoComprovante)

    ''' <summary>
    ''' A new DadosBoleto and TB_CAIXA are created for each form instance.
    ''' </summary>
    Private _strBoleto As New DadosBoleto
    Private _strCaixa As New TB_CAIXA

#Region " C O N S T "

    ''' <summary>
    ''' Public Const values can be read as FormCheckOut.sCancelamento and so on without an instance.
    ''' Each of these five holds a single distinct letter.
    ''' </summary>
    Public Const sCancelamento As String = "C"
    Public Const sDevolucao As String = "D"
    Public Const sEntrega As String = "E"
    Public Const sPrazo As String = "P"
    Public Const sTEF As String = "T"

    ''' <summary>
    ''' This is an ordinary per-instance field, not a constant, even though it sits inside the
    ''' constants region.
    ''' </summary>
    Private _strFidel As DadosFidelidade
    ''' <summary>
    ''' Unlike the one-letter codes above, this constant is a full uppercase word.
    ''' </summary>
    Public Const sQuitacao As String = "QUITACAO"

#End Region

End Class
