' Declares one partial half of a Windows Forms form: the controls it hosts, flags and data rows
' that hold per-instance state, and public string constants naming movement kinds such as sale,
' entry, exit, refund, cancellation and settlement.
Imports ImpressoraFiscal
Imports Auxiliares

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the components the designer adds to the form, and stays Nothing until one is assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents ContaCorrenteLink As LinkLabel
    Friend WithEvents ClienteLink As LinkLabel
    Friend WithEvents OutrosLink As LinkLabel
    Friend WithEvents NaoImpRadioButton As RadioButton
    Friend WithEvents SimImpRadioButton As RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents F6Button As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TotalLink As LinkLabel
    Friend WithEvents VendaPixLabel As Label
    Friend WithEvents PixLink As LinkLabel
    Friend WithEvents PixCheckBox As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents EntradaPixLabel As Label
    Friend WithEvents SaidaPixLabel As Label
    Friend WithEvents DevolucaopixLabel As Label
    Friend WithEvents SaldoPixLabel As Label

#Region "Variaveis"

    ''' <summary>
    ''' Public, so code outside the form can assign the terminal and the caixa and usuario rows
    ''' directly.
    ''' </summary>
    Public _strTerminal As Fiscal.Terminal

    Dim oAPIs As clsListTask

    Dim _bAlt As Boolean
    Dim _bVisualiza As Boolean
    Dim _bEcf As Boolean
    Dim _bVerEcf As Boolean

    Dim _bFechado As Boolean
    Dim _bPbm As Boolean
    Dim _bTEF As Boolean

    Dim _drTerminal As DataRow
    Dim _drAcesso As DataRow

    Dim _ReadFileImprimir As System.IO.StreamReader

    Public _drCaixa As DataRow
    Public _drUsuario As DataRow
    Public _bFaturamento As Boolean
    Public _bTotal As Boolean

#End Region

#Region "Constantes"
    ''' <summary>
    ''' Public constants let other code compare movement kinds against the same text values.
    ''' </summary>
    Public Const sVenda As String = "VENDA"
    Public Const sEntrada As String = "ENTRADA"
    Public Const sSaida As String = "SAIDA"
    Public Const sDevolucao As String = "DEVOLUCAO"
    Public Const sCancelamento As String = "CANCELAMENTO"
    Public Const sQuitacao As String = "QUITACAO"
#End Region

End Class
