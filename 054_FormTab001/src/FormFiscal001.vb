Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports Auxiliares
Imports Almevik
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormFiscal001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region "Objeto"
    ' OBJETO DE ACESSO AO BANCO DE DADOS
    Private _oDados As New Server
    ' OBJETO DE ACESSO AOS COMANDOS DE EXECUÇÃO DE SQL
    Private _oComando As New GenericCommand
    ' OBJETO DE ACESSO AOS COMANDOS DE EXECUÇÃO DE SQL
    Private _oAdo As New GenericSql
    ' OBJETO DO BROWSER DE PESQUISA
    Private _oBronwser As New FormbrowsePrd
    ' OBJETO COM PROPRIEDADES PUBLICAS DO PADRÃO
    Private _oValor As New ProPublicas
    ' ATRIBUTO COM TABELA DE OPERAÇÕES
    Private _dtOpera As New DataTable
    ' ATRIBUTO COM TABELA DE OPERAÇÕES
    Private _dtOperacoes As New DataTable
    ' ATRIBUTO COM A MANIPULAÇÃO DE LINHAS DE OPERAÇÕES
    Private _drOperacao As DataRow
    ' ATRIBUTO COM CAMINHO DO COMPONENTES
    Private _sTabela As String = String.Empty
    ' ATRIBUTO COM NOME DA TELA DOS COMPONENTES
    Private _sTela As String = String.Empty
    'Atributo com a loja
    Private _sLoja As String = String.Empty
    ' OBJETO DE MENSAGENS DO SISTEMA
    Private _oMsg As New FrmShowAlert
#End Region

#Region "Atributos"
    'atributo da tela de substituição dos PISCOFINS
    Private _frmPisCofins As New FormPisCOFIS
    Private bPrincipal As Boolean
    ' ATRIBUTO QUE DIZ DE OPERAÇÃO ESTA ABERTA NA CONSULTA
    Private _bSelOper As Boolean
    ' ATRIBUTO QUE SELECIONA AS LOJAS
    Private _frmLojas As New FormLoja
    ' ATRIUANT QUE SELECIONA A DATA
    Private _oData As New Data
    ' Atributo com a linha da classificação
    Public _drClassificacao As DataRow = Nothing
    ' Atributo com o Codigo do Produto
    Public _sCodProd As String = String.Empty
    ' Atributo com a Descrição do Produto
    Public _sDscProd As String = String.Empty
    ' Atributo com o Array de Lojas
    Public _arrLojas As New ArrayList
    ' Atributo com a flag para adicionar ou não adicionar
    Public _bAdiciona As Boolean = False
    ' Atributo com a flag de perfis
    Public _bAdmin As New Boolean
    ' Atributo com a flag de perfis
    Public _bTotal As New Boolean
#End Region

    ''' <summary>
    ''' InitializeComponent creates every control declared above. Until it runs, these fields are
    ''' Nothing, so any setup that touches a control must come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Form release its window handle and child controls even when a
        ' component's Dispose throws.
        Try
            ' disposing is False when this runs from the finalizer, and then other managed objects
            ' must not be touched. The components container is Nothing unless InitializeComponent
            ' created it, so the check also covers a form with no such components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs last, so the base class is released only after the components it may
            ' depend on are gone.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
