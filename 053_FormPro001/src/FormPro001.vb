Imports Auxiliares
Imports System.Drawing
Imports System.Windows.Forms
Imports Conexao
Imports ZenreRa
Imports Almevik.ProPublicas

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label46 As Label
    Friend WithEvents EntradaTextBox As TextBox
    Friend WithEvents ValidoTEditData As ZenreRa.TEditData
    Friend WithEvents FidelidadeCheckBox As CheckBox

#Region "Declarações"

#Region "Dataset e DataTable"

#End Region

#Region "Booleanas"

    ''' <summary>
    ''' A Boolean field starts as False. Until code sets this flag, the form treats the user as
    ''' having no permission to alter.
    ''' </summary>
    Private _bAlt As Boolean    'Permissão do usuário para alterar
    Private _bD As Boolean      'Habilitação dos Descontos
    Private _bE As Boolean      'Habilitação dos Estados
    ''' <summary>
    ''' Starts False, so the form assumes it was not entered through F4 until told otherwise.
    ''' </summary>
    Private _bf4 As Boolean     'Se entrou pelo F4
    Private _bLinha As Boolean  'Se mudou a linha
    Private _bPreco As Boolean  'Se mudou o preço
    Private _bTributacao As Boolean 'Se mudou o tributo
    Private _bsel As Boolean    'se veio do form sel_estoque
    Private _bAlteraCodigo As Boolean
    Private bShow As Boolean
    Private _bTecnica As Boolean
    ''' <summary>
    ''' All six flags are Public, so any code holding the form can read or set them. Renaming one
    ''' breaks those callers. The existing comment describes only the first name in this
    ''' declaration.
    ''' </summary>
    Public _bInserir As Boolean
    Public _bRecepcao As Boolean
    Public _bSalva As Boolean
    Public _bAdmin As Boolean
    Public _bTotal As Boolean   'Verifica se existe exclusiva1 ativada
    ''' <summary>
    ''' Public, like the flags above. Other code may set it, so it can change outside this class.
    ''' </summary>
    Public _bCadRecep As Boolean
    Public _bAltVda As Boolean

#End Region

#Region "Auxiliares"

    Private _bCadAlt As Boolean

#End Region


#Region "Data Rows"

    ''' <summary>
    ''' Starts False, meaning no access to the fiscal tab is recorded until code sets it.
    ''' </summary>
    Private _bFiscal As Boolean         'Vontrole se houve acesso a aba fiscal
    Private _drFabricante As DataRow    'Verificação de alteração de fabricante
    Private _drClasfis As DataRow 'Verificação de alteração de classificação fiscal
    ''' <summary>
    ''' Public, like _drPesquisa, _sCodLoja and _sDscLoja below. Changing its type or name breaks
    ''' every caller that sets or reads it from outside.
    ''' </summary>
    Public _strRecepcao As CadastroRecepcao 'Passado para Alterform com os dados para preenchimento automático
    Private _drOperacao As DataRow      'Datarow para apoio de pesquisa de tipo de operação
    Public _drPesquisa As DataRow

#End Region

#Region "Data Tables"

#End Region

#Region "Form Objeto"

    Private _oSele As PadraoSelecao     'Formulário seleciona produto

#End Region

#Region "Constantes"

    'Constantes para os objetos fiscais
    Private Const Tributacao As String = "T"
    ''' <summary>
    ''' These three codes are Private constants, so only this class uses them. Each is a single
    ''' character, and code that tells them apart depends on their values staying distinct.
    ''' </summary>
    Private Const Fonte As String = "F"
    Private Const Iss As String = "S"

#End Region

#End Region

End Class
