' Declares the form's controls and the state its members share: labels, a combo box and
' function-key buttons held WithEvents, plus data rows, Boolean flags, integer positions and
' decimal totals. Nothing runs here, so every field starts at its default until assigned.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports FormCom001
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the form's non-visual components and stays Nothing until something assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach with Handles clauses, and assigning a new control to a field
    ''' moves those handlers to it.
    ''' </summary>
    Friend WithEvents Label68 As Label
    Friend WithEvents Label69 As Label
    Friend WithEvents Label70 As Label
    Friend WithEvents Label71 As Label
    Friend WithEvents Label73 As Label
    Friend WithEvents PercLabel As Label
    Friend WithEvents Label75 As Label
    Friend WithEvents Label76 As Label
    Friend WithEvents Label77 As Label
    Friend WithEvents Label81 As Label
    Friend WithEvents Label82 As Label
    Friend WithEvents Label84 As Label
    Friend WithEvents Label85 As Label
    Friend WithEvents Label88 As Label
    Friend WithEvents UFComboBox As ComboBox
    Friend WithEvents Label92 As Label
    Friend WithEvents Label93 As Label
    Friend WithEvents Label94 As Label
    Friend WithEvents Label95 As Label
    Friend WithEvents Label96 As Label
    Friend WithEvents Label97 As Label
    Friend WithEvents F2AlternaButton As Button
    Friend WithEvents F7DadosButton As Button
    Friend WithEvents F9SairButton As Button
    Friend WithEvents Label98 As Label
    Friend WithEvents EmbLabel As Label
    Friend WithEvents CompraDemLabel As Label
    Friend WithEvents F5Button As Button
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents F6Button As Button

    ''' <summary>
    ''' Public, so code outside the form can set or read the row; it is Nothing until then.
    ''' </summary>
    Public drPedido As DataRow
    Private drFabricante, drCliente, drPedidoNew, drProduto As DataRow
    ''' <summary>
    ''' These flags start False, and the Int32 and Decimal fields below start at zero.
    ''' </summary>
    Private _hasSelection, bProd As Boolean
    Private _bTecnica As Boolean
    Private _bForca As Boolean
    Public _bAdmin As Boolean
    Private iPosicao, iQtdPedido, iRow As Int32
    Private _selectedRowIndex As Int32
    Private _quantity As Decimal

    Private drIcmsEnt As DataRow
    Private _exitRequested, _isF8Pressed, _f2Pressed, bXml, bAlter, _isNetValue, bMudou, bDuplicado, bSubs, bEmbalagem, bRec, bCfop, bGridCfop As Boolean
    Private bAdicPed, bCalc, bNovo, bPedido As Boolean
    ''' <summary>
    ''' Decimal keeps base-10 sums exact, so 0.1 + 0.2 gives exactly 0.3.
    ''' </summary>
    Private _auxLiquid, _totalQuantity, dItens, dDigitado As Decimal

End Class
