Imports System.Threading
Imports Conexao
Imports Auxiliares.Auxiliares
Imports Almevik.ProPublicas
Imports Almevik.ProProduto
Imports Almevik.ProCompras

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ProdutosDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CodigoLabel As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label

  Private Const _iPriColumn As Integer = 8
  Public _bNada As Boolean
  Public _bFalta As Boolean
  Public _bForca As Boolean

  Public _sSelecao As String = New String(String.Empty)          'Código das lojas selecionadas 
  Public _sProd As String = New String(String.Empty)             'Código do Produto alterado
  Public _sDtEntrega As String = New String(String.Empty)        'Data da entrega alterada
  Public _arrCodLoja As New ArrayList                            'Lista de códigos das lojas carregadas 
  Public _arrDscLoja As New ArrayList               'Lista de descrições das lojas relacionadas ao usuário
  ''' <summary>
  ''' The thread object is only created here, together with the form. It does not run until Start is
  ''' called. A Thread instance can be started once, so starting this same field a second time
  ''' throws ThreadStateException.
  ''' </summary>
  Dim _thBackup As New Thread(AddressOf GravaBackup)            'Executa a atualização do Backup automático
  ''' <summary>
  ''' The selection and alert forms are built with every instance of this screen, even if they are
  ''' never shown.
  ''' </summary>
  Private _frmLoja As New Almevik.FormLoja()                 'Form de seleção de múltiplas lojas                                         
  Private _oMsg As New Auxiliares.FrmShowAlert()                'Form para exibição de mensagens
  Dim _dtProduto As New DataTable                               'Tabela de Produtos da base de dados
  Dim _oComando As New Conexao.GenericCommand                   'Comandos clássicos do T-SQL   
  Dim _oAdo As New ADOSeven.GenericSql                          'Comandos clássicos do T-SQL
  Dim _dsHisCpa As New DataSet                                  'Dados históricos do CPA
  Dim _dsSelecao As New DataSet                                 'Dados temporários da seleção das lojas
  Dim _dtGrid As New DataTable                                  'Dados carregados no Grid 
  Dim _drProduto As DataRow = Nothing                           'Dados do Produto carregado
  Dim _drFabricante As DataRow = Nothing                        'Fabricante do Produto
  Dim _drPedidoNew As DataRow = Nothing                         'Novo registro a incluir no pedido
  Dim _drTrans As DataRow = Nothing                             'Resultado de uma transação
  Dim _strVenc As New List(Of FormVenc.Vencimento)              'Lista de vencimentos retornada da Tela de atributo
  Dim _oFont As New Font("Arial", 8, FontStyle.Bold)            'Fonte da label quando a linha está selecionada 

  Dim _dQtdPedido As Integer = 0                                'Qtd do Produto para pedido
  Dim _bSel As Boolean                                          'Verifica se a seleção foi realizada ?
  Dim _bProd As Boolean                                         'Estão sendo modificados os produtos ?
  Dim _bClick As Boolean                                        'Flag que indica para não entrar no Click
  Dim _bSair As Boolean                                         'Flag que indica que não tem próxima Tela
  Dim _bGravou As Boolean                                       'Flag que indica que gravar
  Dim _bTecnica As Boolean                                      'Verifica se é uma condição técnica
  ''' <summary>
  ''' The value -1 means no grid row is selected yet, so it must be checked before being used as a
  ''' row index.
  ''' </summary>
  Dim _iRow As Integer = -1                                     'Linha selecionada      
  ''' <summary>
  ''' This is evaluated once, when the form is constructed, so later changes to sPathArq or sUser do
  ''' not move the file. Plain concatenation needs sPathArq to end in a path separator: "C:\Temp\"
  ''' with user "U1" gives "C:\Temp\CPAU1.rst".
  ''' </summary>
  Dim _sRestore As String = sPathArq + "CPA" + sUser + ".rst"   'Backup do CPA
  Dim _iPosicao As Integer = 0                                  'Posição do registro inserido no Pedido 
  Dim _bAlt As Boolean = False                                  'Verifica se alguém está alterando o Produto
  Dim _sHist As String = New String(String.Empty)               'Envolve a data lá no Historico
  Dim _sSugestao As String = New String(String.Empty)

    ''' <summary>
    ''' Field initializers run before this body, so the thread, the helper forms and the tables
    ''' above already exist while the designer controls do not. No initializer may touch a control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form dispose even if releasing the designer components throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left alone. The components field stays Nothing when the designer created nothing
            ' that needs it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
